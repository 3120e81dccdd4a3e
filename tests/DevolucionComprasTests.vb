''' <summary>
''' Tests DevolucionCompras purchase returns and their DetallesDevolucionCompras lines in bodega
''' BD8, including the kardex effects of undoing them. Registrar inserts a header. Linea inserts a
''' line and returns its Id as the last row CargarDetalles lists, so the lines of a return must be
''' added one at a time. The kardex setup, the kardex reads and the movement history come from
''' ComprasTests helpers.
''' </summary>
<Collection("BaseDatos")>
Public Class DevolucionComprasTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        Call New DevolucionCompras With {.Numero = Numero, .Mes = "01", .Fecha = Today, .FechaCreacion = Now, .Nit = Nit, .Factura = "FP" & Numero,
            .Compra = "98100", .Bodega = "BD8", .Valor = 300, .Iva = 57, .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    Private Shared Function Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal) As Integer
        Dim Detalle As New DetallesDevolucionCompras With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Tela " & Referencia,
            .Valor = 100, .Cantidad = Cantidad, .Ccostos = "CC8", .NumeroEntrada = "E1", .UnidadMedida = "MT"}
        Detalle.InsertarDetalle()
        Dim Lineas As DataTable = Detalle.CargarDetalles(Numero)
        ' Reading the last row relies on CargarDetalles listing lines in insertion order.
        Return Lineas.Rows(Lineas.Rows.Count - 1)("Id")
    End Function

    <Fact>
    Public Sub RegistraModificaYBuscaDevolucionesConSusLineas()
        Registrar("8201", "NIT88")
        Registrar("8202", "NIT88")
        Dim Id As Integer = Linea("8201", "RD81", 3)
        Linea("8201", "RD82", 1)
        Dim Devolucion As New DevolucionCompras
        Assert.True(Devolucion.ValidarExistencia("8202"))
        Assert.False(Devolucion.ValidarExistencia("8209"))

        Devolucion.CargarEncabezado("8201")
        Assert.Equal("01", Devolucion.Factura)
        Assert.Equal("98100", Devolucion.Compra)
        Devolucion.Factura = "FP8201"
        Devolucion.Valor = 250
        Devolucion.ModificarEncabezado("8201")
        Dim Cargada As New DevolucionCompras
        Cargada.CargarEncabezado("8201")
        Assert.Equal("FP8201", Cargada.Factura)
        Assert.Equal(250D, Cargada.Valor)

        Assert.Equal(2, Devolucion.ListarPorNit("NIT88").Rows.Count)
        ' ListarPorNumero matches the prefix 820, which catches 8201 and 8202.
        Assert.Equal(2, Devolucion.ListarPorNumero("820").Rows.Count)
        Assert.Equal(2, Devolucion.ListarTodos().Select("Nit = 'NIT88'").Length)

        Dim Detalle As New DetallesDevolucionCompras
        Assert.Equal(2, Detalle.CargarDetalles("8201").Rows.Count)
        Detalle.CargarDetalle(Id)
        Detalle.Cantidad = 2
        Detalle.Modificar(Id)
        Dim Leida As New DetallesDevolucionCompras
        Leida.CargarDetalle(Id)
        Assert.Equal(2D, Leida.Cantidad)
        ' Referencia was not edited, so the reload must still show RD81 alongside the new quantity
        ' of 2.
        Assert.Equal("RD81", Leida.Referencia)
    End Sub

    <Fact>
    Public Sub AnularUnaDevolucionDevuelveSusLineasAlKardexYLasRegistraEnElHistorial()
        ComprasTests.Kardex("BD8", "RD83", 30, 10)
        Registrar("8303", "NIT89")
        Linea("8303", "RD83", 5)
        Linea("8303", "RD84", 2)

        ' Eliminar takes the number as an integer here. It anuls the header and hands each line's
        ' quantity back to the kardex.
        Call New DevolucionCompras().Eliminar(8303)

        ' RD83's kardex purchases become 15, which is the 10 given to Kardex plus the 5 units
        ' returned.
        Assert.Equal(15D, ComprasTests.ComprasKardex("BD8", "RD83"))
        Assert.Equal(-1D, ComprasTests.ComprasKardex("BD8", "RD84"))
        Dim Filas As DataTable = ComprasTests.Historial("8303")
        ' The history rows follow the line order. RD83 runs 40 + 5 = 45, and RD84, which had no
        ' kardex row prepared, runs 0 + 2 = 2.
        Assert.Equal(2, Filas.Rows.Count)
        Assert.Equal(New Object() {40D, 5D, 45D}, New Object() {Filas.Rows(0)("SaldoInicial"), Filas.Rows(0)("Suma"), Filas.Rows(0)("SaldoFinal")})
        Assert.Equal(New Object() {0D, 2D, 2D}, New Object() {Filas.Rows(1)("SaldoInicial"), Filas.Rows(1)("Suma"), Filas.Rows(1)("SaldoFinal")})
        Dim Devolucion As New DevolucionCompras
        Devolucion.CargarEncabezado("8303")
        ' The header stays loadable and is marked as anulled.
        Assert.True(Devolucion.Anulado)
    End Sub

    <Fact>
    Public Sub BorrarLineasSumaSuCantidadALasComprasDelKardexYLasElimina()
        ComprasTests.Kardex("BD8", "RD85", 0, 20)
        Registrar("8305", "NIT90")
        Dim Primera As Integer = Linea("8305", "RD85", 6)
        Linea("8305", "RD86", 1)

        Dim Detalle As New DetallesDevolucionCompras
        Detalle.AgregarDetalleEliminar(Primera)
        ' Only the queued line is deleted. RD85's kardex purchases end at 26, which is the 20
        ' given to Kardex plus the 6 units of the deleted line.
        Detalle.Eliminar()

        Assert.Equal(26D, ComprasTests.ComprasKardex("BD8", "RD85"))
        Assert.Equal("RD86", Detalle.CargarDetalles("8305").Rows(0)("Referencia"))
        Assert.Equal(1, Detalle.CargarDetalles("8305").Rows.Count)
    End Sub

End Class
