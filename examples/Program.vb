Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The library's start: sets the company database, registers two banks, lists them, finds one by
''' name, deletes one and lists again. App.config points every setting at this machine.
''' </summary>
Module Program

    Sub Main()
        Dim Cadena As String = ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString
        CrearSiFalta(Cadena)
        Dim Transaccion As New CapaNegocio.Transacciones
        Transaccion.InicializarConexion(Cadena)

        Dim Banco As New CapaNegocio.Bancos
        For Each Datos As String() In {New String() {"07", "Bancolombia", "111-222"}, New String() {"51", "Davivienda", "333-444"}}
            If Not Banco.ValidarExistencia(Datos(0)) Then
                Banco.Codigo = Datos(0)
                Banco.Nombre = Datos(1)
                Banco.NumeroCuenta = Datos(2)
                Banco.CuentaContable = "111005"
                Banco.Insertar()
            End If
        Next

        Imprimir("Bancos", Banco.ListarTodos())
        Imprimir("Por nombre 'davi'", Banco.ListarPorNombre("davi"))
        Banco.Eliminar("07")
        Imprimir("Tras eliminar 07", Banco.ListarTodos())
    End Sub

    ''' <summary>Creates the company database from db.sql, batch by batch, when it is missing.</summary>
    Private Sub CrearSiFalta(ByVal Cadena As String)
        Dim Datos As New SqlConnectionStringBuilder(Cadena)
        Try
            Using Conexion As New SqlConnection(Cadena)
                Conexion.Open()
                Return
            End Using
        Catch ex As SqlException When ex.Number = 4060
            ' The pool keeps the failed login and would answer the next Open with it, unasked.
            SqlConnection.ClearAllPools()
        End Try
        Dim Lotes As New List(Of String) From {"CREATE DATABASE " & Datos.InitialCatalog}
        Lotes.AddRange(Regex.Split(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "db.sql")), "^GO", RegexOptions.IgnoreCase Or RegexOptions.Multiline))
        For Each Lote As String In Lotes
            If Lote.Trim().Length > 0 Then
                Using Conexion As New SqlConnection(Cadena.Replace(Datos.InitialCatalog, If(Lote Is Lotes(0), "master", Datos.InitialCatalog))), Comando As New SqlCommand(Lote, Conexion)
                    Conexion.Open()
                    Comando.ExecuteNonQuery()
                End Using
            End If
        Next
    End Sub

    Private Sub Imprimir(ByVal Titulo As String, ByVal Tabla As DataTable)
        Console.WriteLine(Titulo & ":")
        For Each Fila As DataRow In Tabla.Rows
            Console.WriteLine("  {0}  {1}  {2}", Fila("CODIGO"), Fila("NOMBRE"), Fila("CUENTA"))
        Next
    End Sub

End Module
