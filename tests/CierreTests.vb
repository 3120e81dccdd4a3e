''' <summary>
''' Database GM62 on SOFTWARE\SQLEXPRESS, the server and database of the default settings that
''' the stock count of the month close connects with, made anew from db.sql.
''' </summary>
Public Class BaseDatosGM62
    ''' <summary>
    ''' Connection string used both by the fixture, which rebuilds the database with it, and by
    ''' CierreTests, which opens each test's connection with it.
    ''' </summary>
    Public Const Cadena As String = "Data Source=SOFTWARE\SQLEXPRESS;Initial Catalog=GM62;User Id=sa;Password=CapaNegocio1"

    Public Sub New()
        ' xUnit builds this fixture once for CierreTests, before its first test, so the database
        ' is rebuilt from the script once and the tests then share its rows.
        BaseDatos.Crear(New SqlConnectionStringBuilder(Cadena), "db.sql")
    End Sub

    Public Shared Sub Control(ByVal Año As String, ByVal Mes As String)
        Dim Control As New ControlMes With {.Año = Año, .Mes = Mes}
        ' Keeps a single control row with Id 1: it is updated when present and inserted otherwise,
        ' so repeated calls rewrite that row instead of adding another.
        If Control.ValidarExistencia(1) Then Control.Modificar(1) Else Control.Insertar()
    End Sub

    Public Shared Function MesDeControl() As String
        Dim Control As New ControlMes
        Control.CargarControl()
        ' Joins the two strings with no separator; with a four-digit year and a two-digit month
        ' this gives the six-character form of the Mes keys on kardex rows.
        Return Control.Año & Control.Mes
    End Function

    ''' <summary>Waits for the worker thread that a handler of ProcesoIniciado caught.</summary>
    Public Shared Sub Esperar(ByVal Hilo As Func(Of Threading.Thread))
        ' Hilo is read through a delegate because the handler assigns it later, on the worker
        ' thread. The spin gives up after 30 seconds and the join after 60, and both results are
        ' asserted, so a close that never starts or never ends fails the test instead of hanging
        ' it.
        Assert.True(Threading.SpinWait.SpinUntil(Function() Hilo() IsNot Nothing, 30000))
        Assert.True(Hilo().Join(60000))
    End Sub

End Class

''' <summary>The month close, run on GM62 (every entity's connection during these tests).</summary>
<Collection("BaseDatos")>
Public Class CierreTests
    Implements IClassFixture(Of BaseDatosGM62), IDisposable

    Public Sub New()
        ' xUnit builds a new instance per test, so each test opens its connection here, after the
        ' fixture has built the database.
        Call New Transacciones().InicializarConexion(BaseDatosGM62.Cadena)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Drops the shared connection after each test, so the connection set here does not stay in
        ' place for the next one.
        CapaDatos.Conectar.Conexion = Nothing
    End Sub

    <Fact>
    Public Sub ElCierreLlevaSaldosYCuentasAlMesSiguienteYAvanzaElMes()
        ' The close works on the control month, so the rows below are written in that month and
        ' the carried balances are read in the month after.
        BaseDatosGM62.Control("2089", "12")
        ' CI1 closes at 10 + 5 + 2 - 4 - 1 = 12, which must become next month's SaldoInicial, with
        ' Ventas starting at zero there.
        Call New Movimientos With {.Bodega = "C1", .Mes = "208912", .Ccostos = "CC", .Referencia = "CI1", .SaldoInicial = 10, .Compras = 5, .EntradasEspeciales = 2,
                                   .Ventas = 4, .SalidasEspeciales = 1, .FechaUltimaCompra = Today}.Insertar()
        Kardex("C1", "208912", "CI2", 6)
        ' CI2 already has a next-month row; the close is expected to overwrite only its
        ' SaldoInicial with the closing 6 and keep its Ventas of 3.
        Kardex("C1", "209001", "CI2", 1, Ventas:=3)
        ' CI4 exists only in the month before the close, so no row for it may appear in the next
        ' month.
        Kardex("C1", "208911", "CI4", 9)
        ' Production stock is keyed also by lot and roll; its balance of 8 + 0 + 1 - 0 - 4 = 5 is
        ' checked on the next-month row with the same lot and roll.
        Tabla("INSERT INTO TBLMOVIMIENTOSPRODUCCION (BODEGA, MES, CCOSTOS, REFERENCIA, LOTE, ROLLO, SALDOINICIAL, COMPRAS, ENTRADASESPECIALES, VENTAS, SALIDASESPECIALES) VALUES ('C1', '208912', 'CC', 'CI3', 'L1', 2, 8, 0, 1, 0, 4)")
        ' Receivables carry Valor + Debitos - Creditos: FC1 carries 1000 + 200 - 300 = 900 and FC2
        ' carries 1000 + 200 - 1000 = 200.
        For Each Cuenta As Object() In {New Object() {"FC1", 300D}, New Object() {"FC2", 1000D}}
            Call New CuentasxCobrar With {.Numero = Cuenta(0), .Mes = "208912", .Nit = "N1", .Fecha = Today, .Vencimiento = Today, .FechaCreacion = Today,
                                          .Valor = 1000, .Debitos = 200, .Creditos = Cuenta(1)}.InsertarEncabezado()
        Next
        ' Payables run the other way, Valor + Creditos - Debitos: 500 + 100 - 250 = 350.
        Call New CuentasxPagar With {.Numero = "FP1", .Mes = "208912", .Nit = "N2", .Fecha = Today, .Vencimiento = Today, .FechaCreacion = Today,
                                     .Valor = 500, .Creditos = 100, .Debitos = 250}.InsertarEncabezado()

        ' Counted before the close over every receivable in the database, because the progress
        ' events asserted below are tied to this count.
        Dim Filas As Integer = New CuentasxCobrar().ListarTodos().Rows.Count
        Dim Eventos As New List(Of String), Hilo As Threading.Thread = Nothing
        Dim Cierre As New Cierre
        ' The handler runs on the close's worker thread, which is how Hilo gets the thread that
        ' Esperar joins.
        AddHandler Cierre.ProcesoIniciado, Sub(Total1, Total2, Total3, Total4)
                                               Hilo = Threading.Thread.CurrentThread
                                               Eventos.Add("inicio " & Total1)
                                           End Sub
        AddHandler Cierre.ActualizarInfo, Sub(Fila, Indice2, Indice3, Indice4) Eventos.Add("fila " & Fila)
        AddHandler Cierre.Finalizado, Sub() Eventos.Add("fin")
        Cierre.IniciarSubproceso()
        BaseDatosGM62.Esperar(Function() Hilo)

        ' Expected events are one start, one progress event per counted receivable and one end.
        ' With Filas = 3 that is 5 events: the start reports 2, and the last progress event, at
        ' index 3, also reports 2.
        Assert.Equal(Filas + 2, Eventos.Count)
        Assert.Equal("inicio " & (Filas - 1), Eventos(0))
        Assert.Equal("fila " & (Filas - 1), Eventos(Filas))
        Assert.Equal("fin", Eventos.Last())
        Assert.Equal("209001", BaseDatosGM62.MesDeControl())

        Assert.Equal(12D, Existencias("C1", "209001", "CI1").SaldoInicial)
        Assert.Equal(0D, Existencias("C1", "209001", "CI1").Ventas)
        Assert.Equal(6D, Existencias("C1", "209001", "CI2").SaldoInicial)
        Assert.Equal(3D, Existencias("C1", "209001", "CI2").Ventas)
        ' The CI4 row of the earlier month was not carried, so no row exists for it in the next
        ' month.
        Assert.False(New Movimientos().ValidarExistencia("C1", "209001", "CC", "CI4"))
        Assert.Equal(5D, CDec(Tabla("SELECT SALDOINICIAL FROM TBLMOVIMIENTOSPRODUCCION WHERE MES = '209001' AND LOTE = 'L1' AND ROLLO = 2").Rows(0)(0)))
        Dim Cobrar As New CuentasxCobrar
        Cobrar.CargarEncabezado("FC1", "209001")
        Assert.Equal(900D, Cobrar.SaldoInicioMes)
        ' On the carried receivable the test expects SaldoInicial set to 1 and Valor to 0, while
        ' the balance itself goes into SaldoInicioMes.
        Assert.Equal(1D, Cobrar.SaldoInicial)
        Assert.Equal(0D, Cobrar.Valor)
        Cobrar.CargarEncabezado("FC2", "209001")
        Assert.Equal(200D, Cobrar.SaldoInicioMes)
        Dim Pagar As New CuentasxPagar
        Pagar.CargarEncabezado("FP1", "209001", "N2")
        Assert.Equal(350D, Pagar.SaldoInicioMes)
        ' The carried payable is expected to hold this CuentaContable, though none was set when
        ' FP1 was inserted.
        Assert.Equal("220505", Pagar.CuentaContable)
    End Sub

    <Fact>
    Public Sub DetenerElCierreEnCursoLoDeshaceTodo()
        ' Uses its own control month and warehouse, so no row of the other close test is touched.
        BaseDatosGM62.Control("2087", "03")
        Kardex("C2", "208703", "CI5", 4)
        Dim Hilo As Threading.Thread = Nothing
        Dim Cierre As New Cierre
        AddHandler Cierre.ProcesoIniciado, Sub(Total1, Total2, Total3, Total4)
                                               Hilo = Threading.Thread.CurrentThread
                                               ' Stops the close from its own thread the moment it
                                               ' starts; everything it did is expected to be
                                               ' undone.
                                               Cierre.DetenerSubproceso()
                                           End Sub
        Using Cajas As New Dialogos
            Cierre.IniciarSubproceso()
            BaseDatosGM62.Esperar(Function() Hilo)
            ' Exactly one dialog is expected to have been closed while the close was being
            ' stopped.
            Assert.Equal(1, Cajas.Cerrados)
        End Using

        ' The control month is unchanged and no row was carried for CI5, so the stop leaves the
        ' database as it was before the close.
        Assert.Equal("208703", BaseDatosGM62.MesDeControl())
        Assert.False(New Movimientos().ValidarExistencia("C2", "208704", "CC", "CI5"))
    End Sub

    <Fact>
    Public Sub ElConteoDeInventarioAjustaCadaSaldoConEntradasYSalidasEspeciales()
        ' Empties the count table so that only the five counts below are applied.
        Tabla("DELETE FROM TBLAJUSTE")
        ' CA1 closes at 10 + 5 + 2 - 4 - 1 = 12; a count of 9 needs a special exit of 3, which
        ' adds to the existing 1 to give SalidasEspeciales 4.
        Call New Movimientos With {.Bodega = "001", .Mes = "208601", .Ccostos = "CC", .Referencia = "CA1", .SaldoInicial = 10, .Compras = 5, .EntradasEspeciales = 2,
                                   .Ventas = 4, .SalidasEspeciales = 1, .FechaUltimaCompra = Today}.Insertar()
        Kardex("001", "208601", "CA2", 4)
        Kardex("001", "208601", "CA4", 6)
        ' Counts against balances: CA2 goes from 4 to 9 and needs an entry of 5. CA3 has no kardex
        ' row, so 7 is entered whole. CA4 already matches at 6. CA9 has no product, so no movement
        ' is written for it.
        For Each Conteo As Object() In {New Object() {"CA1", 9}, New Object() {"CA2", 9}, New Object() {"CA3", 7}, New Object() {"CA4", 6}, New Object() {"CA9", 5}}
            If Conteo(0) <> "CA9" Then Producto(Conteo(0))
            ' Counts are filed under warehouse '1' but the adjusted balances are read in '001', so
            ' the adjustment is expected to map one to the other.
            Tabla("INSERT INTO TBLAJUSTE (BODEGA, REFERENCIA, CANTIDAD, MES) VALUES ('1', @0, @1, '208601')", Conteo(0), Conteo(1))
        Next

        Dim Cierre As New Cierre
        Assert.Equal(0, Cierre.actualizarinventario())

        Dim Saldos As New Movimientos
        For Each Conteo As Object() In {New Object() {"CA1", 9D}, New Object() {"CA2", 9D}, New Object() {"CA3", 7D}, New Object() {"CA4", 6D}}
            Assert.Equal(CDec(Conteo(1)), Saldos.CargarKardexSaldosPorBodegaB("208601", Conteo(0), "001"))
        Next
        Assert.Equal(4D, Existencias("001", "208601", "CA1").SalidasEspeciales)
        Assert.Equal(7D, Existencias("001", "208601", "CA3").EntradasEspeciales)
        ' Only CA1 needs an exit, so the month has exactly one exit line, for 3, carrying the
        ' fixed observation text.
        Dim Salidas As DataTable = Tabla("SELECT D.REFERENCIA, D.CANTIDAD, E.OBSERVACIONES FROM TBLSALIDASESPECIALES E JOIN TBLDETALLESSALIDASESPECIALES D ON D.NUMERO = E.NUMERO WHERE E.MES = '208601'")
        Assert.Equal(1, Salidas.Rows.Count)
        Assert.Equal(3D, CDec(Salidas.Rows(0)("CANTIDAD")))
        Assert.Equal("Ajuste Salida generado por Belmezo", Salidas.Rows(0)("OBSERVACIONES"))
        ' Entries are filtered by warehouse and sorted by reference; CA4, with no difference, and
        ' CA9, with no product, are absent.
        Dim Entradas As DataTable = Tabla("SELECT D.REFERENCIA, D.CANTIDAD FROM TBLENTRADASESPECIALES E JOIN TBLDETALLESENTRADASESPECIALES D ON D.NUMERO = E.NUMERO WHERE E.BODEGA = '001' ORDER BY D.REFERENCIA")
        Assert.Equal("CA2 5.00 CA3 7.00", String.Join(" ", Entradas.Rows.Cast(Of DataRow)().Select(Function(Fila) Fila(0) & " " & Fila(1))))

        ' RecibirEntrada applies a single count. It returns 0 when nothing is written, as for an
        ' unknown product or a count equal to the balance, and 1 when it adjusts, as when CA4 goes
        ' from 6 to 8.
        Assert.Equal(0, Cierre.RecibirEntrada("1", "CA9", 5, "208601"))
        Assert.Equal(0, Cierre.RecibirEntrada("1", "CA4", 6, "208601"))
        Assert.Equal(1, Cierre.RecibirEntrada("1", "CA4", 8, "208601"))
        Assert.Equal(8D, Saldos.CargarKardexSaldosPorBodegaB("208601", "CA4", "001"))
    End Sub

End Class
