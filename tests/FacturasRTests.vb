''' <summary>
''' Covers the FacturasR invoices and their lines. Nueva and Linea build objects that
''' Ventas.Completa fills out. Each test deletes its own rows with Ventas.Ejecutar in a Finally
''' block, so a failed assertion leaves nothing behind. Besides insert, load, update, search and
''' cancel, the T methods copy a header and its lines into the regular invoice tables. The last two
''' tests hand the cartera and month-close methods to shared checks in Ventas.
''' </summary>
<Collection("BaseDatos")>
Public Class FacturasRTests

    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String, Optional ByVal Mes As String = "203006") As FacturasR
        Return Ventas.Completa(New FacturasR With {.Numero = Numero, .Mes = Mes, .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Valor = 1000, .Iva = 190, .Mesa = "M1", .Bodega = "B6"})
    End Function

    Private Shared Function Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal) As DetallesFacturasR
        Return Ventas.Completa(New DetallesFacturasR With {.Numero = Numero, .Referencia = Referencia, .Cantidad = Cantidad, .Valor = 100, .Division = 1})
    End Function

    <Fact>
    Public Sub RegistraModificaListaYAnulaFacturas()
        Try
            Dim Factura As FacturasR = Nueva("96400001", "N91")
            Factura.InsertarEncabezado()
            Nueva("96400002", "N91").InsertarEncabezado()
            Assert.True(Factura.ValidarExistencia("96400002"))
            Assert.False(Factura.ValidarExistencia("96499999"))
            Factura.Mesa = "M5"
            Factura.ModificarEncabezado("96400001")
            Dim Cargada As New FacturasR
            Cargada.CargarEncabezado("96400001")
            Assert.Equal({"N91", "M5"}, {Cargada.Nit, Cargada.Mesa})
            ' The 964000 prefix picks up both test invoices, 96400001 first and then 96400002.
            Assert.Equal({"96400001", "96400002"}, Factura.ListarPorNumero("964000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("NUMERO"))))
            ' An empty search text is expected to match every row, which gives the same count as
            ' ListarTodos.
            Assert.Equal(Factura.ListarPorNumero("").Rows.Count, Factura.ListarTodos().Rows.Count)

            Factura.Eliminar("96400002")
            Cargada.CargarEncabezado("96400002")
            ' Eliminar keeps the invoice and flags it as cancelled.
            Assert.True(Cargada.Anulado)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURASR WHERE NIT = 'N91'")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasSeCarganModificanYBorran()
        Try
            Linea("96400003", "R6A", 2).InsertarDetalle()
            Linea("96400003", "R6B", 3).InsertarDetalle()
            Dim Detalle As New DetallesFacturasR
            Dim Ids As List(Of Integer) = Detalle.CargarDetalles("96400003").Rows.Cast(Of DataRow).Select(Function(Fila) CInt(Fila("ID"))).ToList()
            Assert.Equal(2, Ids.Count)
            Assert.Equal(0, Detalle.CargarDetalles("96499999").Rows.Count)
            Detalle.CargarDetalle(Ids(1))
            Assert.Equal({"R6B", "3"}, {Detalle.Referencia, CInt(Detalle.Cantidad).ToString()})
            Detalle.Cantidad = 4
            Detalle.Modificar(Ids(1))
            Detalle.AgregarDetalleEliminar(Ids(0))
            ' Only the queued first line is removed; the second line keeps the quantity of 4
            ' written just before.
            Detalle.Eliminar()
            Assert.Equal({"R6B 4"}, Detalle.CargarDetalles("96400003").Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1:0}", Fila("REFERENCIA"), Fila("CANTIDAD"))))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESFACTURASR WHERE NUMERO = '96400003'")
        End Try
    End Sub

    <Fact>
    Public Sub PasaLaFacturaYSusLineasALasTablasDeFacturas()
        Try
            Dim Factura As FacturasR = Nueva("96400004", "N92")
            Factura.Propina = 30
            ' InsertarEncabezadoT writes into TBLFACTURAS, which is why the check below uses
            ' Facturas and the cleanup deletes from that table and its details table.
            Factura.InsertarEncabezadoT()
            Linea("96400004", "R6A", 2).InsertarDetalleT()
            Linea("96400004", "R6B", 5).InsertarDetalleT()

            Dim Cargada As New FacturasR
            Cargada.CargarEncabezadoT("96400004")
            Assert.Equal({"N92", "M1"}, {Cargada.Nit, Cargada.Mesa})
            Assert.Equal(30D, Cargada.Propina)
            Assert.True(New Facturas().ValidarExistencia("96400004"))
            Assert.Equal({"R6A 2", "R6B 5"}, New DetallesFacturasR().CargarDetallesT("96400004").Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1:0}", Fila("REFERENCIA"), Fila("CANTIDAD"))).OrderBy(Function(Texto) Texto))
            ' 96400004 is expected to be the highest number, and UltimaInsertada returns it as an
            ' integer.
            Assert.Equal(96400004, Factura.UltimaInsertada())
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURAS WHERE NUMERO = '96400004'", "DELETE FROM TBLDETALLESFACTURAS WHERE NUMERO = '96400004'")
        End Try
    End Sub

    <Fact>
    Public Sub LaCarteraSeOrganizaDesdeLasFacturas()
        Try
            Dim Factura As New FacturasR
            ' The lambda lets ComprobarCartera create invoices for the numbers and months it
            ' chooses before it calls each organizing method.
            Ventas.ComprobarCartera(Sub(Numero, Mes) Nueva(Numero, "N93", Mes).InsertarEncabezado(), AddressOf Factura.OrganizarCartera, AddressOf Factura.OrganizarCarteraMayo,
                                    AddressOf Factura.OrganizarCarteraJ, AddressOf Factura.OrganizarCarteraJulio, AddressOf Factura.OrganizarCartera464748)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURASR WHERE NIT = 'N93'")
        End Try
    End Sub

    <Fact>
    Public Sub ElCierreDeNoviembreLlevaLoPendienteADiciembre()
        ' Passes the close method of a fresh FacturasR to the shared month-close check.
        Ventas.ComprobarCierre(AddressOf New FacturasR().CerrarMesCorrectamente)
    End Sub

End Class
