' Keeps one payment-form record (code, name and a day count) in private fields and moves it to and
' from the TBLFORMASPAGOS table through the CapaDatos entity. Callers set the properties and call
' Insertar, or call CargarFormaPago to fill the fields from a row and then Modificar to write name
' and days back. Every method builds a fresh entity, so the three fields are the only state kept
' between calls. The Listar functions return DataTables sorted by name or code.
Imports System.Data
Imports CapaDatos

Public Class FormasPagos

#Region "Propiedades"

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _Dias As Integer
    Public Property Dias() As Integer
        Get
            Return _Dias
        End Get
        Set(ByVal Value As Integer)
            _Dias = Value
        End Set
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Adds a row from the current field values, so set the properties first: unset strings stay
    ''' Nothing and Dias stays 0.
    ''' </summary>
    Public Sub Insertar()
        With New TBLFORMASPAGOS
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .DIAS = _Dias
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The row is found by the Codigo argument, not the _Codigo field, and only name and days are
    ''' overwritten, so the key never changes here.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        With New TBLFORMASPAGOS
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .DIAS = _Dias
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Codigo As String)
        With New TBLFORMASPAGOS
            .LoadByPrimaryKey(Codigo)
            ' MarkAsDeleted only flags the loaded row; the delete reaches the database when Save
            ' runs.
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        With New TBLFORMASPAGOS
            .LoadByPrimaryKey(Codigo)
            ' A primary-key lookup yields at most one row, so RowCount is 1 when the code exists
            ' and 0 otherwise.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        With New TBLFORMASPAGOS
            .Query.AddOrderBy(TBLFORMASPAGOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        With New TBLFORMASPAGOS
            ' Wrapping the input in % gives a contains match: "01" becomes "%01%" and matches
            ' "101" or "0150"; any % or _ in the input keep their LIKE meaning.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLFORMASPAGOS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        With New TBLFORMASPAGOS
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLFORMASPAGOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        With New TBLFORMASPAGOS
            ' Only a trailing % is added, so this is a prefix match: "A" becomes "A%" and matches
            ' names that start with A.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLFORMASPAGOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' Unlike the other lists, this returns the entity's own underlying table instead of a
            ' copy made by ToTable.
            Return .DefaultView.Table
        End With
    End Function

    Public Sub CargarFormaPago(ByVal Codigo As String)

        With New TBLFORMASPAGOS
            ' An equality filter on CODIGO loads the row, whose columns are then copied into the
            ' fields so the properties show the stored values.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Dias = .DIAS
        End With

    End Sub

#End Region

End Class
