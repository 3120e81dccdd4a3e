' Keeps one locality record, made of a code plus department and municipality codes and names, and
' maps it to the TBLDANE table through its data-layer entity. Insertar adds a row from the fields.
' Cargar fills the fields from a row, Modificar writes them back over a row, and Eliminar removes
' one. The list functions return detached DataTables, either complete or filtered by code or
' municipality name. The five fields are the only state, shared by the write and load methods.
Imports System.Data.SqlClient
Imports CapaDatos

Public Class LocalidadesDANE

    Private _CODIGO As String
    Private _CODIGODEPARTAMENTO As String
    Private _NOMBREDEPARTAMENTO As String
    Private _CODIGOMUNICIPIO As String
    Private _NOMBREMUNICIPIO As String

#Region "==========================================================================================> Propiedes"
    Public Property CODIGO() As String
        Get
            Return _CODIGO
        End Get
        Set(ByVal value As String)
            _CODIGO = value
        End Set
    End Property

    Public Property CODIGODEPARTAMENTO() As String
        Get
            Return _CODIGODEPARTAMENTO
        End Get
        Set(ByVal value As String)
            _CODIGODEPARTAMENTO = value
        End Set
    End Property

    Public Property NOMBREDEPARTAMENTO() As String
        Get
            Return _NOMBREDEPARTAMENTO
        End Get
        Set(ByVal value As String)
            _NOMBREDEPARTAMENTO = value
        End Set
    End Property

    Public Property CODIGOMUNICIPIO() As String
        Get
            Return _CODIGOMUNICIPIO
        End Get
        Set(ByVal value As String)
            _CODIGOMUNICIPIO = value
        End Set
    End Property

    Public Property NOMBREMUNICIPIO() As String
        Get
            Return _NOMBREMUNICIPIO
        End Get
        Set(ByVal value As String)
            _NOMBREMUNICIPIO = value
        End Set
    End Property
#End Region

#Region "==========================================================================================> Métodos"
    ''' <summary>
    ''' Adds a row built from all five fields; no existence check is made here, so ValidarExistencia
    ''' can be called first.
    ''' </summary>
    Public Sub Insertar()

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .AddNew()

            .CODIGO = _CODIGO
            .CODIGODEPARTAMENTO = _CODIGODEPARTAMENTO
            .NOMBREDEPARTAMENTO = _NOMBREDEPARTAMENTO
            .CODIGOMUNICIPIO = _CODIGOMUNICIPIO
            .NOMBREMUNICIPIO = _NOMBREMUNICIPIO

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Finds the row by the CODIGO argument but also writes _CODIGO into it, so if the two differ
    ''' the saved row takes the field's code. After Cargar(c) the two match and only the other four
    ''' columns change.
    ''' </summary>
    Public Sub Modificar(ByVal CODIGO As String)

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .LoadByPrimaryKey(CODIGO)

            .CODIGO = _CODIGO
            .CODIGODEPARTAMENTO = _CODIGODEPARTAMENTO
            .NOMBREDEPARTAMENTO = _NOMBREDEPARTAMENTO
            .CODIGOMUNICIPIO = _CODIGOMUNICIPIO
            .NOMBREMUNICIPIO = _NOMBREMUNICIPIO

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Unlike liquidations, localities are removed outright: MarkAsDeleted flags the loaded row and
    ''' Save issues the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal CODIGO As String)

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .LoadByPrimaryKey(CODIGO)

            .MarkAsDeleted()

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Returns True only when LoadByPrimaryKey found a row, that is when RowCount is above zero.
    ''' </summary>
    Public Function ValidarExistencia(ByVal CODIGO As String) As Boolean

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .LoadByPrimaryKey(CODIGO)

            If TBLDANE.RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With

    End Function

    Public Function ListarTodos() As DataTable

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .Query.AddOrderBy(CapaDatos.TBLDANE.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Contains-match on the code, so "05" matches codes such as "05001" and "1050". The results
    ''' are sorted by code.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLDANE.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Filters on municipality name only, not department name. Any name containing the text
    ''' matches, and case handling follows the database collation.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .Where.NOMBREMUNICIPIO.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBREMUNICIPIO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLDANE.ColumnNames.NOMBREMUNICIPIO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Overwrites all five fields with the stored row for this code, ready for Modificar with the
    ''' same code.
    ''' </summary>
    Public Sub Cargar(ByVal CODIGO As String)

        Dim TBLDANE As New TBLDANE()

        With TBLDANE

            .LoadByPrimaryKey(CODIGO)

            _CODIGO = .CODIGO
            _CODIGODEPARTAMENTO = .CODIGODEPARTAMENTO
            _NOMBREDEPARTAMENTO = .NOMBREDEPARTAMENTO
            _CODIGOMUNICIPIO = .CODIGOMUNICIPIO
            _NOMBREMUNICIPIO = .NOMBREMUNICIPIO

        End With

    End Sub
#End Region

End Class
