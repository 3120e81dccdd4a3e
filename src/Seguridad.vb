Imports Microsoft.VisualBasic
Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Wraps the RBS entity, whose key combines role name, process and permission. The properties hold
''' the values to write, while method parameters identify the existing row to act on.
''' </summary>
Public Class Seguridad

#Region "Propiedades"

    Private _RoleName As String
    Public Property RoleName() As String
        Get
            Return _RoleName
        End Get
        Set(ByVal Value As String)
            _RoleName = Value
        End Set
    End Property

    Private _Process As String
    Public Property Process() As String
        Get
            Return _Process
        End Get
        Set(ByVal Value As String)
            _Process = Value
        End Set
    End Property

    Private _Permission As String
    Public Property Permission() As String
        Get
            Return _Permission
        End Get
        Set(ByVal Value As String)
            _Permission = Value
        End Set
    End Property

#End Region

#Region "Persistencia"

    ''' <summary>
    ''' Writes a new row from the three properties, so RoleName, Process and Permission must be set
    ''' first; ValidarExistencia can test the key beforehand.
    ''' </summary>
    Public Sub Insertar()
        Dim Objeto As New RBS

        With Objeto
            .AddNew()
            .RoleName = _RoleName
            .Process = _Process
            .Permission = _Permission
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Parameters locate the current row and the properties supply its new values, so any key
    ''' column can change in one save; loading (Admin, Ventas, Leer) with Permission set to Escribir
    ''' rewrites that row's permission.
    ''' </summary>
    Public Sub Modificar(ByVal RoleName As String, ByVal Process As String, ByVal Permission As String)
        Dim Objeto As New RBS

        With Objeto
            .LoadByPrimaryKey(RoleName, Process, Permission)
            .RoleName = _RoleName
            .Process = _Process
            .Permission = _Permission
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads by the full key and flags the row deleted; the database changes only when Save runs.
    ''' </summary>
    Public Sub Eliminar(ByVal RoleName As String, ByVal Process As String, ByVal Permission As String)
        Dim Objeto As New RBS

        With Objeto
            .LoadByPrimaryKey(RoleName, Process, Permission)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when loading by the three-part key returned at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal RoleName As String, ByVal Process As String, ByVal Permission As String) As Boolean
        Dim Objeto As New RBS
        Objeto.LoadByPrimaryKey(RoleName, Process, Permission)
        If Objeto.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Consultas"

    ''' <summary>
    ''' Exact match on process and role, sorted by permission ascending, returned as a DataTable
    ''' built from the default view.
    ''' </summary>
    Public Function ListarTodos(ByVal RoleName As String, ByVal Process As String) As DataTable
        Dim Objeto As New RBS
        Dim Param As New RBS

        With Param
            .Where.Process.Value = Process
            .Where.Process.Operator = WhereParameter.Operand.Equal
            .Where.RoleName.Value = RoleName
            .Where.RoleName.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy(Param.MetadataName.Permission, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Same filter as ListarTodos but returns only the row count, so zero means the role has no
    ''' permission rows for that process.
    ''' </summary>
    Public Function ValidarTodos(ByVal RoleName As String, ByVal Process As String) As Integer
        Dim Objeto As New RBS
        Dim Param As New RBS

        With Param
            .Where.Process.Value = Process
            .Where.Process.Operator = WhereParameter.Operand.Equal
            .Where.RoleName.Value = RoleName
            .Where.RoleName.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy(Param.MetadataName.Permission, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .RowCount
        End With

    End Function

    ''' <summary>
    ''' Asks the ASP.NET role provider for the user's roles and overwrites salida on each pass, so
    ''' the result is the last role returned, or Nothing when there are none; roles {Admin, Ventas}
    ''' yield Ventas.
    ''' </summary>
    Public Function ListarRolxUsuario(ByVal Usuario As String) As String

        Dim roles As String() = System.Web.Security.Roles.GetRolesForUser(Usuario)
        Dim salida As String
        For Each Rol As String In roles
            salida = Rol.ToString
        Next
        Return salida

    End Function

#End Region

End Class
