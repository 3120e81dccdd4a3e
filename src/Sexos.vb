Imports Microsoft.VisualBasic
Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Wraps the TBLSEXOS entity keyed by CODIGO; the properties carry values into Insertar and
''' Modificar, and CargarSexo fills them back from the database.
''' </summary>
Public Class Sexos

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

#End Region

#Region "Persistencia"

    ''' <summary>
    ''' Inserts a row from Codigo and Nombre as currently set on this instance.
    ''' </summary>
    Public Sub Insertar()
        Dim Objeto As New TBLSEXOS
        With Objeto
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Only NOMBRE is rewritten; the code used for lookup stays unchanged, unlike
    ''' Seguridad.Modificar, which can rewrite key columns.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim Objeto As New TBLSEXOS
        With Objeto
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Nothing is removed until Save commits the row flagged by MarkAsDeleted.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim Objeto As New TBLSEXOS

        With Objeto
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when a row with that code was loaded.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim Objeto As New TBLSEXOS
        Objeto.LoadByPrimaryKey(Codigo)
        If Objeto.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Consultas"

    ''' <summary>
    ''' Loads every row ordered by name and returns a table built from the default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Consulta As New TBLSEXOS

        With Consulta
            .Query.AddOrderBy(Consulta.MetadataName.NOMBRE, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Wrapping the input in % makes a substring match: "M" becomes "%M%" and matches any code
    ''' containing M.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim Consulta As New TBLSEXOS

        With Consulta
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(Consulta.MetadataName.CODIGO, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Same substring search as ListarPorCodigo but on NOMBRE, sorted by name.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim Consulta As New TBLSEXOS

        With Consulta
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(Consulta.MetadataName.NOMBRE, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Only a trailing % is added, so this is a prefix match: "Fe" becomes "Fe%" and matches names
    ''' starting with Fe. It returns the view's underlying table rather than a ToTable copy.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim Consulta As New TBLSEXOS

        With Consulta
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(Consulta.MetadataName.NOMBRE, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.Table
        End With

    End Function

#End Region

#Region "Carga"

    ''' <summary>
    ''' Filters by exact code and copies the loaded row's code and name into the fields, so later
    ''' calls such as Modificar work from those values.
    ''' </summary>
    Public Sub CargarSexo(ByVal Codigo As String)
        Dim Consulta As New TBLSEXOS

        With Consulta
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
        End With
    End Sub

#End Region

End Class
