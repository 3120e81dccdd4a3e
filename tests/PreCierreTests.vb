''' <summary>The pre-close, run on GM62 (every entity's connection during these tests).</summary>
<Collection("BaseDatos")>
Public Class PreCierreTests
    Implements IClassFixture(Of BaseDatosGM62), IDisposable

    ''' <summary>
    ''' Every test here starts by pointing the shared connection at the GM62 database.
    ''' </summary>
    Public Sub New()
        Call New Transacciones().InicializarConexion(BaseDatosGM62.Cadena)
    End Sub

    ''' <summary>
    ''' Clears the shared connection so that later test classes don't keep using GM62.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CapaDatos.Conectar.Conexion = Nothing
    End Sub

    <Fact>
    Public Sub ElPrecierreLlevaLosSaldosSinAvanzarElMes()
        BaseDatosGM62.Control("2088", "06")
        ' The closing balance of CP1 in warehouse C3 is 10 + 3 - 4 = 9, which must become its
        ' opening balance for 208807.
        Kardex("C3", "208806", "CP1", 10, Entradas:=3, Ventas:=4)
        Call New CuentasxPagar With {.Numero = "PP1", .Mes = "208806", .Nit = "N3", .Fecha = Today, .Vencimiento = Today, .FechaCreacion = Today,
                                     .Valor = 500, .Debitos = 100}.InsertarEncabezado()
        Dim Finalizado As Boolean, Hilo As Threading.Thread = Nothing
        Dim Precierre As New PreCierre
        ' The handler records the thread that raises ProcesoIniciado; Esperar is then handed a
        ' function returning that thread.
        AddHandler Precierre.ProcesoIniciado, Sub(Total1, Total2, Total3, Total4) Hilo = Threading.Thread.CurrentThread
        AddHandler Precierre.Finalizado, Sub() Finalizado = True
        Precierre.IniciarSubproceso()
        BaseDatosGM62.Esperar(Function() Hilo)

        Assert.True(Finalizado)
        Assert.Equal(9D, Existencias("C3", "208807", "CP1").SaldoInicial)
        Dim Pagar As New CuentasxPagar
        Pagar.CargarEncabezado("PP1", "208807", "N3")
        ' The 500 value less 100 in debits gives the 400 carried into the new month.
        Assert.Equal({400D, 1D}, {Pagar.SaldoInicioMes, Pagar.SaldoInicial})
        Assert.Equal("220505", Pagar.CuentaContable)
        ' The control month stays at 208806: the pre-close carries balances forward without
        ' advancing the month.
        Assert.Equal("208806", BaseDatosGM62.MesDeControl())
    End Sub

    <Fact>
    Public Sub ElConteoDelPrecierreSacaLoQueSobra()
        Producto("CP2")
        Kardex("002", "208602", "CP2", 12)
        Dim Precierre As New PreCierre
        ' A product with no stock row returns 0. Counting 9 of CP2's 12 units returns 1, books the
        ' extra 3 as special outputs and leaves a balance of 9. Warehouse 2 here reaches the row
        ' stored as 002.
        Assert.Equal(0, Precierre.RecibirEntrada("2", "CP9", 5, "208602"))
        Assert.Equal(1, Precierre.RecibirEntrada("2", "CP2", 9, "208602"))
        Assert.Equal(3D, Existencias("002", "208602", "CP2").SalidasEspeciales)
        Assert.Equal(9D, New Movimientos().CargarKardexSaldosPorBodegaB("208602", "CP2", "002"))
    End Sub

End Class
