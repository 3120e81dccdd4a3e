''' <summary>
''' Checks that Transacciones groups bank inserts and deletes: Iniciar or IniciarNoConfirmado opens
''' a transaction, Confirmar keeps its work and Cancelar undoes all of it. A third test points the
''' data layer at a freshly created database with InicializarConexion and then back again. Each test
''' deletes the banks it committed, so later tests find the table as it was.
''' </summary>
<Collection("BaseDatos")>
Public Class TransaccionesTests

    Private Shared Sub Registrar(ByVal Codigo As String)
        Call New Bancos With {.Codigo = Codigo, .Nombre = "Banco " & Codigo, .NumeroCuenta = "1", .CuentaContable = "1110"}.Insertar()
    End Sub

    <Fact>
    Public Sub ConfirmarGuardaLasFilasYCancelarLasDescarta()
        Dim Transaccion As New Transacciones
        Transaccion.Iniciar()
        Registrar("T1")
        Registrar("T2")
        Transaccion.Confirmar()

        Transaccion.Iniciar()
        Registrar("T3")
        Call New Bancos().Eliminar("T1")
        ' Cancelar undoes both the T3 insert and the T1 delete, so T1 is still there afterwards.
        Transaccion.Cancelar()

        Dim Banco As New Bancos
        Assert.True(Banco.ValidarExistencia("T1"))
        Assert.True(Banco.ValidarExistencia("T2"))
        Assert.False(Banco.ValidarExistencia("T3"))
        Banco.Eliminar("T1")
        Banco.Eliminar("T2")
    End Sub

    <Fact>
    Public Sub IniciarNoConfirmadoTambienGuardaOSueltaLasFilasJuntas()
        Dim Transaccion As New Transacciones
        Try
            Transaccion.IniciarNoConfirmado()
            Registrar("T4")
            Registrar("T5")
            ' Inside the open transaction, the uncommitted T5 is already visible to a new Bancos.
            Assert.True(New Bancos().ValidarExistencia("T5"))
            Transaccion.Cancelar()
            Assert.False(New Bancos().ValidarExistencia("T4"))

            Transaccion.IniciarNoConfirmado()
            Registrar("T6")
            Transaccion.Confirmar()
            Dim Banco As New Bancos
            Assert.True(Banco.ValidarExistencia("T6"))
            Banco.Eliminar("T6")
        Finally
            ' The level it sets stays for every later transaction: the other tests run with the default.
            MyGeneration.dOOdads.TransactionMgr.IsolationLevel = IsolationLevel.ReadCommitted
        End Try
    End Sub

    <Fact>
    Public Sub InicializarConexionLlevaLosTrabajosAOtraBaseDeDatos()
        Dim Empresa As String = Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString
        Dim Otra As New SqlConnectionStringBuilder(Empresa)
        ' The extra database takes the company catalogue's name plus _T7 and gets a TBLBANCOS
        ' table of its own.
        Otra.InitialCatalog &= "_T7"
        Dim Maestra As New SqlConnectionStringBuilder(Empresa) With {.InitialCatalog = "master"}
        BaseDatos.Ejecutar(Maestra.ConnectionString, "CREATE DATABASE " & Otra.InitialCatalog)
        Dim Transaccion As New Transacciones
        Try
            BaseDatos.Ejecutar(Otra.ConnectionString, "CREATE TABLE TBLBANCOS (CODIGO VARCHAR(50) NOT NULL PRIMARY KEY, CUENTA VARCHAR(255) NULL, CUENTACONTABLE VARCHAR(255) NULL, NOMBRE VARCHAR(255) NULL)")
            Transaccion.InicializarConexion(Otra.ConnectionString)
            Registrar("T7")
            Registrar("T8")
            ' Two rows means the new database holds only T7 and T8.
            Assert.Equal(2, New Bancos().ListarTodos().Rows.Count)
            Transaccion.InicializarConexion(Empresa)
            Assert.False(New Bancos().ValidarExistencia("T7"))
        Finally
            ' The company connection is restored before the drop, even when an assertion fails, so
            ' the following tests work on the company database.
            Transaccion.InicializarConexion(Empresa)
            BaseDatos.Ejecutar(Maestra.ConnectionString, "DROP DATABASE " & Otra.InitialCatalog)
        End Try
    End Sub

End Class
