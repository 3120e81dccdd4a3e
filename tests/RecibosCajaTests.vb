''' <summary>
''' Covers cash receipts: the header, its lines, and what deleting either does to the receivables.
''' Recibo, Linea and Cuenta insert a receipt header, a receipt line and a receivable invoice for
''' month 20245. A nature 2 line that names an invoice is tied to that invoice's Creditos. Annulling
''' the receipt, or deleting such lines through the queue, subtracts each line's value from those
''' credits.
''' </summary>
<Collection("BaseDatos")>
Public Class RecibosCajaTests

    Private Shared Sub Recibo(ByVal Numero As String, ByVal Nit As String, ByVal Valor As Decimal)
        Call New RecibosCaja With {.Numero = Numero, .Mes = "20245", .Nit = Nit, .Fecha = #5/20/2024#, .Vendedor = "V1", .Valor = Valor,
            .Saldo = 0, .ImprimirSaldo = 1, .CuentaContable = "110505", .Zona = "Z1", .FechaCreacion = #5/20/2024#, .Documento = "RC"}.InsertarEncabezado()
    End Sub

    ''' <summary>
    ''' Returns the new line's Id; nature 2 lines post to account 130505 and the rest to 110505.
    ''' </summary>
    Private Shared Function Linea(ByVal Numero As String, ByVal Factura As String, ByVal Naturaleza As Integer, ByVal Valor As Decimal) As Integer
        Return New DetallesRecibosCaja With {.Numero = Numero, .Factura = Factura, .Naturaleza = Naturaleza, .Valor = Valor, .Descripcion = "Abono",
            .CuentaContable = If(Naturaleza = 2, "130505", "110505"), .UnidadMedida = "UND"}.InsertarDetalle()
    End Function

    ''' <summary>
    ''' Every receivable is for 1000 with the given credits, so a test can read how much a deletion
    ''' takes back.
    ''' </summary>
    Private Shared Function Cuenta(ByVal Numero As String, ByVal Creditos As Decimal) As CuentasxCobrar
        Dim Nueva As New CuentasxCobrar With {.Numero = Numero, .Mes = "20245", .Nit = "N77", .Valor = 1000, .Creditos = Creditos,
            .Fecha = #5/2/2024#, .Vencimiento = #6/1/2024#, .FechaCreacion = #5/2/2024#}
        Nueva.InsertarEncabezado()
        Return Nueva
    End Function

    <Fact>
    Public Sub RegistraModificaYBuscaRecibosConSusLineas()
        Recibo("770001", "N77", 500)
        Recibo("770002", "N78", 300)
        Dim Encabezado As New RecibosCaja
        Encabezado.CargarEncabezado("770001")
        ' Mes is changed as well, but the reload shows ModificarEncabezado keeps it at 20245 while
        ' Valor becomes 550. ImprimirSaldo, inserted as 1, is expected to read 0.
        Encabezado.Valor = 550
        Encabezado.Mes = "20246"
        Encabezado.ModificarEncabezado("770001")
        Dim Cargado As New RecibosCaja
        Cargado.CargarEncabezado("770001")
        Assert.Equal(550D, Cargado.Valor)
        Assert.Equal("20245", Cargado.Mes)
        Assert.Equal(0, Cargado.ImprimirSaldo)
        Assert.Equal("RC", Cargado.Documento)
        ' The number search matches a prefix, but the Nit search needs the whole value, so N7
        ' finds nothing.
        Assert.Equal(2, Encabezado.ListarPorNumero("77000").Rows.Count)
        Assert.Equal("770002", Encabezado.ListarPorNit("N78").Rows(0)("Numero"))
        Assert.Equal(0, Encabezado.ListarPorNit("N7").Rows.Count)
        ' UltimaInsertada gives the number of the latest receipt as an integer.
        Assert.Equal(770002, Encabezado.UltimaInsertada())
        Assert.True(Encabezado.ValidarExistencia("770002"))
        Assert.False(Encabezado.ValidarExistencia("770009"))

        Dim Id As Integer = Linea("770001", "77001", 2, 500)
        Linea("770001", "", 1, 500)
        Dim Detalle As New DetallesRecibosCaja
        Detalle.CargarDetalle(Id)
        Detalle.Valor = 550
        Detalle.Modificar(Id)
        ' Lines come back in insertion order: the modified line with 550, then the untouched one
        ' with 500.
        Assert.Equal({550D, 500D}, Detalle.CargarDetalles("770001").Rows.Cast(Of DataRow).Select(Function(Fila) CDec(Fila("Valor"))))
        Assert.Equal(Id, CInt(Detalle.CargarDetallesFactura("77001").Rows(0)("Id")))
        Assert.Equal(0, Detalle.CargarDetalles("770009").Rows.Count)
    End Sub

    <Fact>
    Public Sub AnularUnReciboDevuelveCadaLineaALosCreditosDeSuFactura()
        Dim Primera As CuentasxCobrar = Cuenta("77002", 700)
        Dim Segunda As CuentasxCobrar = Cuenta("77003", 300)
        Try
            Recibo("770003", "N77", 500)
            Linea("770003", "77002", 2, 400)
            Linea("770003", "77003", 2, 100)
            Dim Encabezado As New RecibosCaja
            ' Eliminar keeps the header but marks it annulled, and gives each line's value back to
            ' its invoice: 700 - 400 = 300 and 300 - 100 = 200.
            Encabezado.Eliminar("770003", "20245")

            Encabezado.CargarEncabezado("770003")
            Assert.True(Encabezado.Anulado)
            Primera.CargarEncabezado("77002", "20245")
            Segunda.CargarEncabezado("77003", "20245")
            Assert.Equal(300D, Primera.Creditos)
            Assert.Equal(200D, Segunda.Creditos)
        Finally
            Primera.Eliminar("77002", "20245")
            Segunda.Eliminar("77003", "20245")
        End Try
    End Sub

    <Fact>
    Public Sub EliminarLineasDevuelveSoloLasDeNaturalezaDosConFactura()
        Dim Factura As CuentasxCobrar = Cuenta("77004", 700)
        Try
            Dim Detalle As New DetallesRecibosCaja
            ' Only the first line, nature 2 with invoice 77004, returns its 400, so 700 becomes
            ' 300. The nature 1 line and the line with no invoice change nothing. All three rows
            ' are still deleted and the queue emptied.
            Detalle.AgregarDetalleEliminar(Linea("770004", "77004", 2, 400))
            Detalle.AgregarDetalleEliminar(Linea("770004", "77004", 1, 400))
            Detalle.AgregarDetalleEliminar(Linea("770004", "", 2, 50))
            Detalle.Eliminar("20245")

            Factura.CargarEncabezado("77004", "20245")
            Assert.Equal(300D, Factura.Creditos)
            Assert.Equal(0, Detalle.CargarDetalles("770004").Rows.Count)
            Assert.Equal(0, Detalle.DetallesEliminados.Count)
        Finally
            Factura.Eliminar("77004", "20245")
        End Try
    End Sub

End Class
