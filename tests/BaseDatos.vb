Imports System.Configuration
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Creates the master database (MiConnectionString2, from master.sql) and the company database
''' (MiConnectionString, from db.sql) anew through the SQL Server stand-in, once for all tests.
''' </summary>
Public Class BaseDatos

    ''' <summary>
    ''' xUnit builds this fixture once for the collection, and master.sql runs before db.sql.
    ''' </summary>
    Public Sub New()
        Crear("MiConnectionString2", "master.sql")
        Crear("MiConnectionString", "db.sql")
    End Sub

    Private Shared Sub Crear(ByVal Nombre As String, ByVal Script As String)
        Crear(New SqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings(Nombre).ConnectionString), Script)
    End Sub

    ''' <summary>Creates the database that Cadena names anew from the script.</summary>
    Public Shared Sub Crear(ByVal Cadena As SqlConnectionStringBuilder, ByVal Script As String)
        ' The target name is kept and the builder is pointed at master, because a database cannot
        ' be dropped or created while it is the current database.
        Dim BD As String = Cadena.InitialCatalog
        Cadena.InitialCatalog = "master"
        ' Only the existence check takes the name as a parameter; DROP and CREATE receive BD as
        ' literal text.
        Ejecutar(Cadena.ConnectionString, "IF EXISTS (SELECT * FROM master..sysdatabases WHERE Name = @nombre)" & vbNewLine & "DROP DATABASE " & BD & vbNewLine & "CREATE DATABASE " & BD, BD)
        ' Restoring InitialCatalog makes every script batch run inside the new database. The
        ' caller's builder is changed in place and ends up pointing at that database.
        Cadena.InitialCatalog = BD
        Dim Texto As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Script))
        ' GO is a batch separator for client tools, not T-SQL, so the text is split at lines that
        ' begin with it, in any case. For example, "A\nGO\nB" yields "A\n" and "\nB".
        For Each Lote As String In Regex.Split(Texto, "^GO", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            ' Pieces that hold only whitespace, such as the text after a final GO, are skipped.
            If Lote.Trim().Length > 0 Then Ejecutar(Cadena.ConnectionString, Lote)
        Next
    End Sub

    Public Shared Sub Ejecutar(ByVal Cadena As String, ByVal Sql As String, Optional ByVal Nombre As String = Nothing)
        Using Conexion As New SqlConnection(Cadena), Comando As New SqlCommand(Sql, Conexion)
            ' Only the existence check passes Nombre; script batches are sent without parameters.
            If Nombre IsNot Nothing Then Comando.Parameters.AddWithValue("@nombre", Nombre)
            Conexion.Open()
            Comando.ExecuteNonQuery()
        End Using
    End Sub

End Class

''' <summary>
''' Binds the "BaseDatos" collection name used by the test classes to the BaseDatos fixture. Its
''' constructor then runs once, and the tests in those classes run one after another.
''' </summary>
<CollectionDefinition("BaseDatos")>
Public Class ColeccionBaseDatos
    Implements ICollectionFixture(Of BaseDatos)
End Class
