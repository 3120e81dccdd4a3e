' Stand-in for the caller's ASP.NET role store: Mono's only role provider (SqlRoleProvider) needs the
' ASP.NET stored procedures on a real SQL Server. This provider keeps the roles and their users in
' memory, for the configuration's roleManager to name.

''' <summary>Roles and the users in each, held for the life of the application domain.</summary>
Public Class RolesEnMemoria
    Inherits System.Web.Security.RoleProvider

    Private ReadOnly Miembros As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)

    Public Overrides Property ApplicationName As String = "/"

    Public Overrides Sub CreateRole(ByVal roleName As String)
        If Not Miembros.ContainsKey(roleName) Then Miembros.Add(roleName, New HashSet(Of String)(StringComparer.OrdinalIgnoreCase))
    End Sub

    Public Overrides Function DeleteRole(ByVal roleName As String, ByVal throwOnPopulatedRole As Boolean) As Boolean
        Return Miembros.Remove(roleName)
    End Function

    Public Overrides Function RoleExists(ByVal roleName As String) As Boolean
        Return Miembros.ContainsKey(roleName)
    End Function

    Public Overrides Sub AddUsersToRoles(ByVal usernames As String(), ByVal roleNames As String())
        For Each Rol As String In roleNames
            Miembros(Rol).UnionWith(usernames)
        Next
    End Sub

    Public Overrides Sub RemoveUsersFromRoles(ByVal usernames As String(), ByVal roleNames As String())
        For Each Rol As String In roleNames
            Miembros(Rol).ExceptWith(usernames)
        Next
    End Sub

    Public Overrides Function IsUserInRole(ByVal username As String, ByVal roleName As String) As Boolean
        Return RoleExists(roleName) AndAlso Miembros(roleName).Contains(username)
    End Function

    Public Overrides Function GetRolesForUser(ByVal username As String) As String()
        Return Miembros.Where(Function(r) r.Value.Contains(username)).Select(Function(r) r.Key).ToArray()
    End Function

    Public Overrides Function GetUsersInRole(ByVal roleName As String) As String()
        Return Miembros(roleName).ToArray()
    End Function

    Public Overrides Function GetAllRoles() As String()
        Return Miembros.Keys.ToArray()
    End Function

    Public Overrides Function FindUsersInRole(ByVal roleName As String, ByVal usernameToMatch As String) As String()
        Return Miembros(roleName).Where(Function(u) u.Contains(usernameToMatch)).ToArray()
    End Function

End Class
