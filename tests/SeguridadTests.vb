''' <summary>
''' Checks the permission catalogue, kept as role, process and permission triples, and the lookup of
''' a user's role through the System.Web.Security role provider.
''' </summary>
<Collection("BaseDatos")>
Public Class SeguridadTests

    Private Shared Sub Permitir(ByVal Rol As String, ByVal Proceso As String, ByVal Permiso As String)
        Call New Seguridad With {.RoleName = Rol, .Process = Proceso, .Permission = Permiso}.Insertar()
    End Sub

    <Fact>
    Public Sub GuardaModificaListaYEliminaPermisos()
        Permitir("Cajero", "Facturas", "Crear")
        Permitir("Cajero", "Facturas", "Anular")
        Dim Permisos As New Seguridad
        Assert.True(Permisos.ValidarExistencia("Cajero", "Facturas", "Anular"))
        ' ValidarTodos counts the permissions a role has on one process; here that is the two just
        ' inserted.
        Assert.Equal(2, Permisos.ValidarTodos("Cajero", "Facturas"))

        Permisos.RoleName = "Cajero"
        Permisos.Process = "Facturas"
        Permisos.Permission = "Consultar"
        ' Modificar takes the old triple as its key and writes the triple held in the properties,
        ' so Anular becomes Consultar.
        Permisos.Modificar("Cajero", "Facturas", "Anular")
        Dim Lista As DataTable = Permisos.ListarTodos("Cajero", "Facturas")
        ' The listing is expected in ascending order of Permission.
        Assert.Equal({"Consultar", "Crear"}, Lista.Rows.Cast(Of DataRow)().Select(Function(f) CStr(f("Permission"))).ToArray())
        Assert.Equal(0, Permisos.ValidarTodos("Cajero", "Compras"))

        Permisos.Eliminar("Cajero", "Facturas", "Consultar")
        Permisos.Eliminar("Cajero", "Facturas", "Crear")
        Assert.False(Permisos.ValidarExistencia("Cajero", "Facturas", "Crear"))
    End Sub

    <Fact>
    Public Sub DaElRolDelUsuarioSegunElProveedorDeRoles()
        System.Web.Security.Roles.CreateRole("Bodeguero")
        System.Web.Security.Roles.AddUserToRole("pedro", "Bodeguero")
        Assert.Equal("Bodeguero", New Seguridad().ListarRolxUsuario("pedro"))
        ' A user with no role gives Nothing, not an empty string.
        Assert.Null(New Seguridad().ListarRolxUsuario("nadie"))
    End Sub

End Class
