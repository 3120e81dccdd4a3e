''' <summary>
''' Tests CuentasxCobrar receivables keyed by Numero and Mes. Registrar inserts a header with a
''' fixed zone, seller and account, and a Fecha 30 days before the due date. The first test covers
''' editing, searches and deletion. The second builds four receivables for client N72 with dates
''' relative to today, so overdue status depends on the run date; it checks the balance, the overdue
''' count and raw queries, and removes the rows in Finally.
''' </summary>
<Collection("BaseDatos")>
Public Class CuentasxCobrarTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Mes As String, ByVal Nit As String, ByVal Valor As Decimal, ByVal Vencimiento As Date,
                                 Optional ByVal SaldoInicioMes As Decimal = 0, Optional ByVal Debitos As Decimal = 0, Optional ByVal Creditos As Decimal = 0)
        ' Fecha is derived from the due date, so a receivable due on 5/31/2024 gets 5/1/2024.
        Call New CuentasxCobrar With {.Numero = Numero, .Mes = Mes, .Nit = Nit, .Zona = "Z1", .Vendedor = "V1", .Fecha = Vencimiento.AddDays(-30),
            .Vencimiento = Vencimiento, .Valor = Valor, .SaldoInicioMes = SaldoInicioMes, .Debitos = Debitos, .Creditos = Creditos,
            .CuentaContable = "130505", .FechaCreacion = Date.Today}.InsertarEncabezado()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaCuentas()
        Registrar("71001", "20245", "N71", 1000, #5/31/2024#)
        Registrar("71002", "20245", "N71", 250, #6/15/2024#)
        Dim Cuenta As New CuentasxCobrar
        Assert.True(Cuenta.ValidarExistencia("71001", "20245"))
        ' The same Numero under another Mes is a different key, and that key does not exist.
        Assert.False(Cuenta.ValidarExistencia("71001", "20246"))

        Cuenta.CargarEncabezado("71001", "20245")
        Cuenta.Creditos = 300
        Cuenta.ModificarEncabezado("71001", "20245")
        Dim Cargada As New CuentasxCobrar
        Cargada.CargarEncabezado("71001", "20245")
        Assert.Equal(300D, Cargada.Creditos)
        Assert.Equal(1000D, Cargada.Valor)
        Assert.Equal(#5/31/2024#, Cargada.Vencimiento)

        ' ListarPorNumero matches the prefix 7100, which catches both 71001 and 71002.
        Assert.Equal(2, Cuenta.ListarPorNumero("7100").Rows.Count)
        Assert.Equal(2, Cuenta.ListarTodos().Select("Nit = 'N71'").Length)
        ' The search still finds 71002 when the number is given as 071002.
        Assert.Equal(250D, CDec(Cuenta.ListarPorNumeroMes("071002", "20245").Rows(0)("Valor")))
        Assert.Equal(0, Cuenta.ListarPorNumeroMes("71002", "20246").Rows.Count)

        Cuenta.Eliminar("71001", "20245")
        Cuenta.Eliminar("71002", "20245")
        Assert.False(Cuenta.ValidarExistencia("71002", "20245"))
        ' Eliminar removes rows outright here, so the prefix search comes back empty.
        Assert.Equal(0, Cuenta.ListarPorNumero("7100").Rows.Count)
    End Sub

    <Fact>
    Public Sub ElSaldoYLasVencidasSeCalculanPorClienteYMes()
        Registrar("72001", "20245", "N72", 1000, Date.Today.AddDays(-10), Debitos:=200, Creditos:=300)
        Registrar("72002", "20245", "N72", 0, Date.Today.AddDays(-40), SaldoInicioMes:=500, Creditos:=500)
        Registrar("72003", "20245", "N72", 400, Date.Today.AddDays(20))
        ' This copy of 72001 in month 20244 is also overdue, but the balance and overdue count for
        ' 20245 must leave it out.
        Registrar("72001", "20244", "N72", 1000, Date.Today.AddDays(-10))
        Try
            Dim Cuenta As New CuentasxCobrar
            ' 1000 + 200 - 300 from the first, the settled carried one adds 0, the one not yet due 400.
            Assert.Equal(1300D, Cuenta.Saldo("N72", "20245"))
            Assert.Equal(1300D, New DistribucionPagos().Saldo("N72", "20245"))
            Assert.Equal(0D, Cuenta.Saldo("N72", "20246"))
            ' Only 72001 is counted: it is 10 days past due with 1000 + 200 - 300 = 900 pending.
            ' 72002 is 40 days past due yet is not counted, since its Valor is 0 and its carried
            ' 500 is fully credited. 72003 is not yet due.
            Assert.Equal(1, Cuenta.RetornarNumeroFacturasVencidas("N72", "20245"))
            Assert.Equal(0, Cuenta.RetornarNumeroFacturasVencidas("N00", "20245"))

            Dim Filas As DataTable = Cuenta.ObtenerCuentas("SELECT Numero, Mes FROM TBLCUENTASXCOBRAR WHERE Nit = 'N72' ORDER BY Mes, Numero")
            ' ObtenerCuentas runs the given SQL and names the resulting table TBLCUENTASXCOBRAR.
            Assert.Equal("TBLCUENTASXCOBRAR", Filas.TableName)
            Assert.Equal({"20244", "20245", "20245", "20245"}, Filas.Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Mes"))))
        Finally
            ' The Finally removes all four receivables even when an assert fails, so reruns start
            ' without N72 rows.
            For Each Numero As String In {"72001", "72002", "72003"}
                Call New CuentasxCobrar().Eliminar(Numero, "20245")
            Next
            Call New CuentasxCobrar().Eliminar("72001", "20244")
        End Try
    End Sub

End Class
