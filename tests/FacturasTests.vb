''' <summary>
''' Tests the Facturas invoice class and its DetallesFacturas lines on TBLFACTURAS, including the
''' inventory and receivables effects of cancelling an invoice or deleting a line. It also holds the
''' Ventas module shared by the three invoice test classes. Ventas seeds a product with a stock row,
''' runs SQL through the test connection string, and reads stock history and receivables back as
''' space-joined strings, so a single assertion compares them. ComprobarCartera and ComprobarCierre
''' take an invoice class's methods as delegates, so each invoice class runs the same receivables
''' and close scenarios. Each test deletes its own rows in Finally.
''' </summary>
<Collection("BaseDatos")>
Public Class FacturasTests

    ''' <summary>
    ''' The tests expect terminal filters to count only invoices whose Documento equals the
    ''' terminal's consecutive. FV6 is the consecutive of terminal T6 and FX6 matches no terminal.
    ''' </summary>
    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String, ByVal Documento As String, Optional ByVal Mes As String = "203006") As Facturas
        Dim Factura As New Facturas With {.Numero = Numero, .Mes = Mes, .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Vendedor = "V6", .Bodega = "B6", .Valor = 1000, .Iva = 190, .ClaveUsuario = "ANA", .Documento = Documento}
        Factura.InsertarEncabezado()
        Return Factura
    End Function

    ''' <summary>
    ''' Returns what InsertarDetalle returns, which the tests then use as the line Id for
    ''' CargarDetalle and Modificar.
    ''' </summary>
    Private Shared Function Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal) As Integer
        Return New DetallesFacturas With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Articulo " & Referencia, .Cantidad = Cantidad, .Valor = 100, .Ccostos = "CC"}.InsertarDetalle()
    End Function

    <Fact>
    Public Sub RegistraModificaCargaYListaFacturas()
        ' The terminal is created before Try and deleted in Finally, so the T6 filters below have
        ' a consecutive to match.
        Call New Terminales With {.CODIGO = "T6", .NOMBRE = "Caja 6", .CONSECUTIVO = "FV6"}.Insertar()
        Try
            Dim Factura As Facturas = Nueva("96100001", "N61", "FV6")
            Nueva("96100002", "N61", "FX6")
            Assert.True(Factura.ValidarExistencia("96100002"))
            ' A number that does not exist counts 0 rather than failing.
            Assert.Equal(0, Factura.Cantidad("96199999"))

            Factura.Observaciones = "Entregar en porteria"
            Factura.Valor = 2000
            Factura.ModificarEncabezado("96100001")
            Dim Cargada As New Facturas
            Cargada.CargarEncabezado("96100001")
            Assert.Equal("Entregar en porteria", Cargada.Observaciones)
            Assert.Equal(2000D, Cargada.Valor)
            ' Vencimiento was not touched and must survive the modification unchanged.
            Assert.Equal(#7/3/2030#, Cargada.Vencimiento)

            ' The last inserted number comes back as an integer; 96100002 was inserted after
            ' 96100001.
            Assert.Equal(96100002, Factura.UltimaInsertada())
            ' An empty terminal and SINTERMINAL both skip the terminal filter and return both N61
            ' invoices. T6 keeps only 96100001, whose Documento FV6 is T6's consecutive.
            Assert.Equal(2, Factura.ListarPorNit("N61", "").Rows.Count)
            Assert.Equal(2, Factura.ListarPorNit("N61", "SINTERMINAL").Rows.Count)
            Assert.Equal("96100001", Factura.ListarPorNit("N61", "T6").Rows.Cast(Of DataRow).Single()("NUMERO"))
            ' ListarTodos filters by terminal and month, and the month 203006 matches Nueva's
            ' default.
            Assert.Equal("96100001", Factura.ListarTodos("T6", "203006").Rows.Cast(Of DataRow).Single()("NUMERO"))
            ' As with ListarPorNit, an empty terminal and SINTERMINAL must give the same count.
            Assert.Equal(Factura.ListarTodos("", "").Rows.Count, Factura.ListarTodos("SINTERMINAL", "").Rows.Count)
            Assert.Equal(2, Factura.ListarPorNumero("961000", "").Rows.Count)
            Assert.Equal(1, Factura.ListarPorNumero("961000", "T6").Rows.Count)
            Assert.Equal(0, Factura.ListarPorNumero("96199", "").Rows.Count)
            Assert.Contains("NIT", Factura.NombreColumnasGenerico("TBLFACTURAS").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila(0))))
        Finally
            Call New Terminales().Eliminar("T6")
            Ventas.Ejecutar("DELETE FROM TBLFACTURAS WHERE NUMERO LIKE '961000%'")
        End Try
    End Sub

    <Fact>
    Public Sub AnularDevuelveLasCantidadesAlInventarioYBorraLaCuenta()
        ' Stock row for R6A with opening 10 and 4 sold. R6B gets no stock row.
        Ventas.Surtir("R6A", 10, 4)
        Try
            Dim Factura As Facturas = Nueva("96100003", "N62", "FV6")
            Linea("96100003", "R6A", 3)
            Linea("96100003", "R6B", 2)
            ' A receivable with the same number and month is created so the test can check that
            ' cancelling removes it.
            Call New CuentasxCobrar With {.Numero = "96100003", .Mes = "203006", .Nit = "N62", .Valor = 1190, .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#}.InsertarEncabezado()

            Factura.Eliminar("96100003", "203006")

            ' Sales fall from 4 to 1, because the 3 units of the R6A line go back to stock.
            Assert.Equal(1D, Ventas.Vendidas("R6A"))
            ' There is one history row per line. R6A opens at 6 (10 less 4), adds 3 and ends at 9.
            ' R6B had no stock, so it goes 0 plus 2 to 2. The 1 and 4 are module and process as
            ' stored.
            Assert.Equal({"R6A 1 4 6 3 0 9", "R6B 1 4 0 2 0 2"}, Ventas.HistorialVenta("96100003"))
            Assert.False(New CuentasxCobrar().ValidarExistencia("96100003", "203006"))
            Dim Cargada As New Facturas
            Cargada.CargarEncabezado("96100003")
            ' The header is kept and flagged as cancelled rather than deleted.
            Assert.True(Cargada.Anulado)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESFACTURAS WHERE NUMERO = '96100003'", "DELETE FROM TBLFACTURAS WHERE NUMERO = '96100003'")
            ' Removes the B6 stock rows, the R6 products and this invoice's history, which Surtir
            ' and the cancellation created.
            Ventas.BorrarInventario("96100003")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasSeCarganModificanYAlBorrarseDevuelvenInventario()
        ' Stock row for R6A with opening 20 and 8 sold.
        Ventas.Surtir("R6A", 20, 8)
        Try
            Nueva("96100004", "N63", "FV6")
            Dim Primera As Integer = Linea("96100004", "R6A", 5)
            Linea("96100004", "R6C", 1)
            Dim Detalle As New DetallesFacturas
            Assert.Equal({"R6A", "R6C"}, Detalle.CargarDetalles("96100004").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("REFERENCIA"))))
            Assert.Equal(0, Detalle.CargarDetalles("96199999").Rows.Count)

            Detalle.CargarDetalle(Primera)
            Assert.Equal("Articulo R6A", Detalle.Descripcion)
            ' The quantity is raised from 5 to 6, and the line is then deleted through the queue.
            Detalle.Cantidad = 6
            Detalle.Modificar(Primera)
            Detalle.AgregarDetalleEliminar(Primera)
            Detalle.Eliminar()

            ' Sales fall from 8 to 2, so the edited 6 units, not the 5 inserted, go back. The
            ' history opens at 12, which is 20 less 8, adds 6 and ends at 18.
            Assert.Equal({"R6C"}, Detalle.CargarDetalles("96100004").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("REFERENCIA"))))
            Assert.Equal(2D, Ventas.Vendidas("R6A"))
            Assert.Equal({"R6A 1 4 12 6 0 18"}, Ventas.HistorialVenta("96100004"))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESFACTURAS WHERE NUMERO = '96100004'", "DELETE FROM TBLFACTURAS WHERE NUMERO = '96100004'")
            Ventas.BorrarInventario("96100004")
        End Try
    End Sub

    <Fact>
    Public Sub LaCarteraSeOrganizaDesdeLasFacturas()
        Try
            Dim Factura As New Facturas
            Ventas.ComprobarCartera(Sub(Numero, Mes) Nueva(Numero, "N64", "FV6", Mes), AddressOf Factura.OrganizarCartera, AddressOf Factura.OrganizarCarteraMayo,
                                    AddressOf Factura.OrganizarCarteraJ, AddressOf Factura.OrganizarCarteraJulio, AddressOf Factura.OrganizarCartera464748)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURAS WHERE NIT = 'N64'")
        End Try
    End Sub

    <Fact>
    Public Sub ElCierreLlevaLoPendienteAlMesSiguienteYAvanzaElMes()
        ' Control row 1 is saved first, because the test moves it and the close advances it.
        ' Finally restores it, or removes it if the test created it.
        Dim Control As New ControlMes
        Dim Habia As Boolean = Control.ValidarExistencia(1)
        If Habia Then Control.CargarControl()
        Dim Anterior As New ControlMes With {.Mes = Control.Mes, .Año = Control.Año, .Version = Control.Version, .AñoMesComienzo = Control.AñoMesComienzo}
        Try
            ' Raw insert so that Modificar(1) has a row to change when none existed.
            If Not Habia Then Ventas.Ejecutar("INSERT INTO control10 (Id) VALUES (1)")
            ' Sets the control to month 12 of 2031, the month of the two invoices below.
            Call New ControlMes With {.Mes = "12", .Año = "2031"}.Modificar(1)
            Nueva("96100005", "N65", "FV6", "203112")
            Nueva("96100006", "N65", "FV6", "203112")
            Dim Factura As New Facturas
            ' Creates the receivables of both 203112 invoices, 1190 each.
            Factura.OrganizarCartera()
            Dim Cuenta As New CuentasxCobrar
            Cuenta.CargarEncabezado("96100005", "203112")
            ' 96100005 keeps 1190 plus 100 less 190, which is 1100 pending. 96100006 is fully paid
            ' with 1190.
            Cuenta.Debitos = 100
            Cuenta.Creditos = 190
            Cuenta.ModificarEncabezado("96100005", "203112")
            Cuenta.CargarEncabezado("96100006", "203112")
            Cuenta.Creditos = 1190
            Cuenta.ModificarEncabezado("96100006", "203112")

            Using Dialogo As New Dialogos
                ' The first close carries 1100 of 96100005 into 203201 and leaves 96100006 behind.
                Factura.CerrarMesCorrectamente()
                Cuenta.CargarEncabezado("96100005", "203201")
                ' Crediting 100 on the carried row makes the second close carry 1000 into 203202.
                Cuenta.Creditos = 100
                Cuenta.ModificarEncabezado("96100005", "203201")
                Factura.CerrarMesCorrectamente()
                ' Each of the two closes is expected to produce one closed dialog.
                Assert.Equal(2, Dialogo.Cerrados)
            End Using

            ' Each carried row has Valor 0, the pending amount as opening balance and the carried
            ' flag 1. The originals keep Valor 1190.
            Assert.Equal({"96100005 203112 1190 0 0", "96100005 203201 0 1100 1", "96100005 203202 0 1000 1", "96100006 203112 1190 0 0"}, Ventas.Cartera("96100005", "96100006"))
            Control.CargarControl()
            ' Two closes moved the control from month 12 of 2031 to month 02 of 2032.
            Assert.Equal("02", Control.Mes)
            Assert.Equal("2032", Control.Año)
        Finally
            If Habia Then Anterior.Modificar(1) Else Control.Eliminar(1)
            Ventas.Ejecutar("DELETE FROM TBLFACTURAS WHERE NIT = 'N65'", "DELETE FROM TBLCUENTASXCOBRAR WHERE Nit = 'N65'")
        End Try
    End Sub

End Class

''' <summary>
''' What the sales documents' tests share: a product with a stock row to start from (warehouse B6,
''' month 203006, cost centre CC), and the rows the jobs write, read back through the classes' own
''' loaders.
''' </summary>
Friend Module Ventas

    ''' <summary>Fills every text property still empty with "", as the ...T calls need all their parameters.</summary>
    Friend Function Completa(Of T)(ByVal Objeto As T) As T
        ' Reflects on the static type T, so only writable String properties declared on T or its
        ' bases are touched. Values that are already set, including "", are left as they are.
        For Each Propiedad As Reflection.PropertyInfo In GetType(T).GetProperties().Where(Function(P) P.PropertyType Is GetType(String) AndAlso P.CanWrite)
            If Propiedad.GetValue(Objeto) Is Nothing Then Propiedad.SetValue(Objeto, "")
        Next
        Return Objeto
    End Function

    ''' <summary>A product with its ledger row in warehouse B6, month 203006: opening stock and sales.</summary>
    Friend Sub Surtir(ByVal Referencia As String, ByVal Inicial As Decimal, ByVal Vendidas As Decimal)
        ' Inserts the product, then its stock row, without checking whether either already exists.
        ' BorrarInventario removes both.
        Call New Productos With {.Referencia = Referencia, .Nombre = "Articulo " & Referencia, .FechaNuevoPbv = #6/1/2030#}.Insertar()
        Call New Movimientos With {.Bodega = "B6", .Mes = "203006", .Ccostos = "CC", .Referencia = Referencia, .SaldoInicial = Inicial, .Ventas = Vendidas, .FechaUltimaCompra = #6/1/2030#}.Insertar()
    End Sub

    Friend Function Vendidas(ByVal Referencia As String) As Decimal
        Dim Movimiento As New Movimientos
        ' Fails the test when the stock row is gone. Ventas is read straight after the check with
        ' no other load.
        Assert.True(Movimiento.ValidarExistencia("B6", "203006", "CC", Referencia))
        Return Movimiento.Ventas
    End Function

    Friend Function Consultar(ByVal Sql As String) As IEnumerable(Of String)
        ' Each row becomes its values joined by spaces. Decimals are written without decimals, so
        ' 1190.00 becomes 1190, and other values go through CStr. ToList runs the query once.
        Return New Facturas().CargarTablaGenerica(Sql, "Consulta").Rows.Cast(Of DataRow).Select(
            Function(Fila) String.Join(" ", Fila.ItemArray.Select(Function(Valor) If(TypeOf Valor Is Decimal, CDec(Valor).ToString("0"), CStr(Valor))))).ToList()
    End Function

    ''' <summary>The stock history of a document: reference, module, process, opening, added, taken and final balances.</summary>
    Friend Function HistorialVenta(ByVal Numero As String) As IEnumerable(Of String)
        Return Consultar("SELECT Referencia, Modulo, Proceso, SaldoInicial, Suma, Resta, SaldoFinal FROM TBLHISTORIALMOVIMIENTOS WHERE Numero = '" & Numero & "' ORDER BY Referencia")
    End Function

    ''' <summary>The receivables of the given numbers: number, month, value, opening balance and carried flag.</summary>
    Friend Function Cartera(ByVal ParamArray Numeros() As String) As IEnumerable(Of String)
        ' ORDER BY Numero, Mes puts each number's carried rows after its original, because yyyymm
        ' text sorts by month. This matches the order of the expected arrays.
        Return Consultar("SELECT Numero, Mes, Valor, Saldo_ini_mes, Saldo_inicial FROM TBLCUENTASXCOBRAR WHERE Numero IN ('" & String.Join("','", Numeros) & "') ORDER BY Numero, Mes")
    End Function

    Friend Sub Ejecutar(ByVal ParamArray Sentencias() As String)
        For Each Sentencia As String In Sentencias
            ' Each statement gets its own call on the test connection string, in the order given.
            BaseDatos.Ejecutar(System.Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString, Sentencia)
        Next
    End Sub

    Friend Sub BorrarInventario(ByVal Numero As String)
        ' The underscore matches exactly one character, so every R6 product with one more
        ' character goes. All B6 stock rows go too, but only this number's history.
        Ejecutar("DELETE FROM TBLMOVIMIENTOS WHERE BODEGA = 'B6'", "DELETE FROM TBLPRODUCTOS WHERE REFERENCIA LIKE 'R6_'", "DELETE FROM TBLHISTORIALMOVIMIENTOS WHERE Numero = '" & Numero & "'")
    End Sub

    ''' <summary>
    ''' Runs an invoice class's receivables rebuilds over four invoices of 1000 plus 190 of VAT: one of
    ''' April 2011, one of May, one of June and number 47 of March. OrganizarCartera enters each in its
    ''' own month; then the May, June and July rebuilds carry the month before as an opening balance and
    ''' enter their own month as new, and the 46-47-48 one enters invoice 47 alone.
    ''' </summary>
    Friend Sub ComprobarCartera(ByVal Registrar As Action(Of String, String), ByVal Organizar As Action, ByVal Mayo As Action, ByVal Junio As Action, ByVal Julio As Action, ByVal Organizar464748 As Action)
        Dim Numeros() As String = {"96140", "96150", "96160", "47"}
        ' Receivables of these numbers are cleared before, between and after the two rounds, so
        ' each round sees only its own rows.
        Dim Limpiar As Action = Sub() Ejecutar("DELETE FROM TBLCUENTASXCOBRAR WHERE Numero IN ('" & String.Join("','", Numeros) & "')")
        Limpiar()
        Try
            Registrar("96140", "201104")
            Registrar("96150", "201105")
            Registrar("96160", "201106")
            Registrar("47", "201103")
            Organizar()
            ' OrganizarCartera alone gives each invoice one new row in its own month, with flag 0.
            Assert.Equal({"47 201103 1190 0 0", "96140 201104 1190 0 0", "96150 201105 1190 0 0", "96160 201106 1190 0 0"}, Cartera(Numeros))
            ' Clearing here means the second assertion reflects only the month rebuilds and the
            ' 46-47-48 one.
            Limpiar()
            Mayo()
            Junio()
            Julio()
            Organizar464748()
            ' 96140 appears carried in 201105 and 201107 but gets no 201106 row. 96150 and 96160
            ' are new in their own month and carried after it. 47 is carried only into 201107.
            Assert.Equal({"47 201103 1190 0 0", "47 201107 0 1190 1",
                          "96140 201105 0 1190 1", "96140 201107 0 1190 1",
                          "96150 201105 1190 0 0", "96150 201106 0 1190 1", "96150 201107 0 1190 1",
                          "96160 201106 1190 0 0", "96160 201107 0 1190 1"}, Cartera(Numeros))
        Finally
            Limpiar()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one of the fixed closes of November 2011 over four receivables of 201111: an invoice of the
    ''' month and a carried balance with something left to pay go into 201112 as opening balances, each
    ''' at what is left after its credits; the two paid ones stay behind.
    ''' </summary>
    Friend Sub ComprobarCierre(ByVal Cerrar As Action)
        Dim Numeros() As String = {"96311", "96312", "96313", "96314"}
        Dim Limpiar As Action = Sub() Ejecutar("DELETE FROM TBLCUENTASXCOBRAR WHERE Numero IN ('" & String.Join("','", Numeros) & "')")
        ' The carried flag is 1 exactly when Valor is 0, marking a balance brought from an earlier
        ' month.
        Dim Cuenta = Sub(Numero As String, Valor As Decimal, SaldoInicioMes As Decimal, Creditos As Decimal)
                         Call New CuentasxCobrar With {.Numero = Numero, .Mes = "201111", .Zona = "001", .Nit = "N6C", .Valor = Valor, .SaldoInicioMes = SaldoInicioMes,
                             .SaldoInicial = If(Valor = 0, 1, 0), .Creditos = Creditos, .Fecha = #11/2/2011#, .Vencimiento = #12/2/2011#, .FechaCreacion = #11/2/2011#}.InsertarEncabezado()
                     End Sub
        Limpiar()
        Try
            ' 96311 leaves 1000 pending after 190 of credit, and 96312 is fully paid. 96313 leaves
            ' 500 of its 800 opening, and 96314 is fully paid.
            Cuenta("96311", 1190, 0, 190)
            Cuenta("96312", 500, 0, 500)
            Cuenta("96313", 0, 800, 300)
            Cuenta("96314", 0, 400, 400)
            Using Dialogo As New Dialogos
                Cerrar()
                Assert.Equal(1, Dialogo.Cerrados)
            End Using
            ' Only the two pending receivables gain a 201112 row, each with Valor 0, the pending
            ' amount as opening balance and the carried flag 1.
            Assert.Equal({"96311 201111 1190 0 0", "96311 201112 0 1000 1", "96312 201111 500 0 0", "96313 201111 0 800 1", "96313 201112 0 500 1", "96314 201111 0 400 1"}, Cartera(Numeros))
        Finally
            Limpiar()
        End Try
    End Sub

End Module
