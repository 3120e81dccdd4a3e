''' <summary>
''' These tests cover purchase orders keyed by a text number, and their lines keyed by number and
''' reference. Registrar and Linea insert rows with fixed values. The tests then load, modify and
''' search those rows. Eliminar on a header only voids the order, while queued line ids are truly
''' deleted. When a reference repeats, CargarDetalleLinea is expected to return the first stored
''' line.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenesComprasTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        ' Factura is built from the number, so each order gets its own invoice text, for example
        ' "OFOC81".
        Call New OrdenesCompras With {.Numero = Numero, .Mes = "02", .Fecha = Today, .FechaCreacion = Now, .Nit = Nit, .Factura = "OF" & Numero,
            .Valor = 800, .Iva = 152, .Observaciones = "Entrega en planta", .TasaCambio = 1, .ClaveUsuario = "ana", .Bodega = "BO8"}.InsertarEncabezado()
    End Sub

    Private Shared Sub Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal)
        ' Every line is given Cantidad2 = 9 when it is inserted.
        Call New DetallesOrdenesCompras With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Hilo " & Referencia, .Valor = 40,
            .Cantidad = Cantidad, .Cantidad2 = 9, .Ccostos = "CC8", .UnidadMedida = "UN"}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaYBuscaOrdenesConSusLineas()
        Registrar("OC81", "NIT86")
        Registrar("OC82", "NIT86")
        Linea("OC81", "RO81", 10)
        Linea("OC81", "RO82", 4)
        Dim Orden As New OrdenesCompras
        Assert.True(Orden.ValidarExistencia("OC82"))
        Assert.False(Orden.ValidarExistencia("OC89"))

        Orden.CargarEncabezado("OC81")
        Orden.Observaciones = "Entrega en bodega"
        Orden.ModificarEncabezado("OC81")
        Dim Cargada As New OrdenesCompras
        Cargada.CargarEncabezado("OC81")
        Assert.Equal("Entrega en bodega", Cargada.Observaciones)
        Assert.Equal("BO8", Cargada.Bodega)
        Assert.Equal(800D, Cargada.Valor)

        Assert.Equal(2, Orden.ListarPorNit("NIT86").Rows.Count)
        ' The prefix "OC8" matches both OC81 and OC82.
        Assert.Equal(2, Orden.ListarPorNumero("OC8").Rows.Count)
        Assert.Equal(2, Orden.ListarTodos().Select("Nit = 'NIT86'").Length)

        Dim Detalle As New DetallesOrdenesCompras
        Dim Lineas As DataTable = Detalle.CargarDetalles("OC81")
        Assert.Equal(2, Lineas.Rows.Count)
        ' Rows(1) is the RO82 line, the second one inserted for OC81.
        Detalle.CargarDetalle(Lineas.Rows(1)("Id"))
        Detalle.Cantidad = 6
        Detalle.Modificar(Detalle.Id)
        Dim Leida As New DetallesOrdenesCompras
        Leida.CargarDetalleLinea("OC81", "RO82")
        Assert.Equal(6D, Leida.Cantidad)
        ' Cantidad2 was 9 at insert, yet after the insert and Modificar it reads 0.
        Assert.Equal(0D, Leida.Cantidad2)
    End Sub

    <Fact>
    Public Sub AnularConservaLaOrdenYBorrarLineasLasElimina()
        Registrar("OC93", "NIT87")
        Linea("OC93", "RO83", 5)
        Linea("OC93", "RO84", 7)
        Linea("OC93", "RO83", 2)
        Dim Orden As New OrdenesCompras
        ' Eliminar voids the order; the header can still be loaded and reports Anulado as true.
        Orden.Eliminar("OC93")
        Orden.CargarEncabezado("OC93")
        Assert.True(Orden.Anulado)

        Dim Detalle As New DetallesOrdenesCompras
        ' RO83 appears twice, with quantities 5 and 2, and the first lookup gets the one with 5.
        Detalle.CargarDetalleLinea("OC93", "RO83")
        Assert.Equal(5D, Detalle.Cantidad)
        Detalle.AgregarDetalleEliminar(Detalle.Id)
        Detalle.Eliminar()
        Detalle.CargarDetalleLinea("OC93", "RO83")
        ' Once the first RO83 line is deleted, the same lookup falls through to the remaining
        ' line, with quantity 2.
        Assert.Equal(2D, Detalle.Cantidad)
        Assert.Equal(2, Detalle.CargarDetalles("OC93").Rows.Count)
    End Sub

End Class
