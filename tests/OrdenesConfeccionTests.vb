''' <summary>
''' These tests cover garment-making orders and their supply lines. Headers are keyed by number and
''' inserted through the Orden helper with fixed warehouses and a settlement number built from the
''' order number. Eliminar on a header voids it rather than removing it, while queued line ids are
''' deleted from the lines.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenesConfeccionTests

    Private Shared Sub Orden(ByVal Numero As String, ByVal Proveedor As String, ByVal Prendas As Decimal)
        ' NumeroLiquidacion is "LQ-" followed by the order number, which is checked after the edit
        ' below.
        Call New OrdenesConfeccion With {.Numero = Numero, .TipoOrden = "CONF", .Nit = "OCF900", .Proveedor = Proveedor, .Mes = "2024-05",
            .Fecha = #5/2/2024#, .FechaEntrega = #5/30/2024#, .FechaCreacion = #5/2/2024#, .Referencia = "BLUSA", .Bodega = "01",
            .BodegaInsumos = "02", .TotalPrendasConfeccionar = Prendas, .NumeroLiquidacion = "LQ-" & Numero}.InsertarEncabezado()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaOrdenesDeConfeccion()
        Orden("OCF-1", "Taller A", 200)
        Orden("OCF-2", "Taller B", 50)
        Dim Oc As New OrdenesConfeccion
        Oc.CargarEncabezado("OCF-1")
        Oc.Proveedor = "Taller C"
        Oc.TotalPrendasConfeccionar = 180
        Oc.ModificarEncabezado("OCF-1")

        Dim Cargada As New OrdenesConfeccion
        Cargada.CargarEncabezado("OCF-1")
        Assert.Equal("Taller C", Cargada.Proveedor)
        Assert.Equal(180D, Cargada.TotalPrendasConfeccionar)
        Assert.Equal("02", Cargada.BodegaInsumos)
        Assert.Equal("LQ-OCF-1", Cargada.NumeroLiquidacion)
        Assert.Equal(2, Oc.ListarPorNumero("OCF-").Rows.Count)
        ' ListarTodos is expected to return OCF-2, the later of the two inserts, as its first row.
        Assert.Equal("OCF-2", Oc.ListarTodos().Rows(0)("Numero"))
        Assert.False(Oc.ValidarExistenciaPedido("OCF-9"))

        Oc.Eliminar("OCF-2")
        ' After Eliminar the order still exists; it is only voided, as the Anulado check shows.
        Assert.True(Oc.ValidarExistencia("OCF-2"))
        Cargada.CargarEncabezado("OCF-2")
        Assert.True(Cargada.Anulado)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLineasDeInsumos()
        ' BOTON is inserted twice, and the HILO line sits between the two BOTON lines. BOTON gets
        ' quantity 12 and HILO gets 3, while Subtotal is fixed at 600 for all of them.
        For Each Referencia As String In {"BOTON", "HILO", "BOTON"}
            Call New DetallesOrdenesConfeccion With {.Numero = "OCFD-1", .Referencia = Referencia, .Asignacion = "INSUMO",
                .Cantidad = If(Referencia = "HILO", 3, 12), .Valor = 50, .Subtotal = 600}.InsertarDetalle()
        Next
        Dim Detalle As New DetallesOrdenesConfeccion
        Dim Lineas As DataTable = Detalle.CargarDetalles("OCFD-1")
        Assert.Equal(3, Lineas.Rows.Count)

        Detalle.CargarDetalleLinea("OCFD-1", "HILO")
        ' The HILO line is the second of the three rows, because it was inserted second.
        Assert.Equal(CInt(Lineas.Rows(1)("Id")), Detalle.Id)
        Detalle.Cantidad = 5
        ' Subtotal is set by hand at 5 × 50 = 250; it is not worked out from Cantidad and Valor.
        Detalle.Subtotal = 250
        Detalle.Modificar(Detalle.Id)
        Dim Cargado As New DetallesOrdenesConfeccion
        Cargado.CargarDetalle(Detalle.Id)
        Assert.Equal(250D, Cargado.Subtotal)

        Detalle.AgregarDetalleEliminar(CInt(Lineas.Rows(0)("Id")))
        Detalle.AgregarDetalleEliminar(Detalle.Id)
        Detalle.Eliminar()
        ' Deleting rows 0 and 1 leaves only the second BOTON line, the one at row 2.
        Assert.Equal(CInt(Lineas.Rows(2)("Id")), CInt(Detalle.CargarDetalles("OCFD-1").Rows(0)("Id")))
        Assert.Equal(1, Detalle.CargarDetalles("OCFD-1").Rows.Count)
    End Sub

End Class
