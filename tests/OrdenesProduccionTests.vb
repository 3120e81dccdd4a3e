''' <summary>
''' These tests cover production orders and their lines. Orders are keyed by number and inserted
''' through the Orden helper. Lines are inserted through Linea with an explicit sequence value and
''' are expected to come back sorted by that value, not in insert order. Eliminar on a header voids
''' it but keeps its data. Eliminar on lines deletes the ids queued with AgregarDetalleEliminar.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenesProduccionTests

    Private Shared Sub Orden(ByVal Numero As String, ByVal Nit As String, ByVal Valor As Decimal)
        Call New OrdenesProduccion With {.Numero = Numero, .Nit = Nit, .Mes = "2024-03", .Fecha = #3/1/2024#, .FechaDespacho = #3/10/2024#,
            .FechaCreacion = #3/1/2024#, .Valor = Valor, .Bodega = "01", .Vendedor = "V1"}.InsertarEncabezado()
    End Sub

    Private Shared Sub Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal, ByVal Orden As Integer)
        ' Subtotal is Cantidad × 100 (for example, 5 gives 500), and both Aumento and Orden take
        ' the sequence value passed in.
        Call New DetallesOrdenesProduccion With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Pieza " & Referencia,
            .Cantidad = Cantidad, .Valor = 100, .Subtotal = Cantidad * 100, .Aumento = Orden, .Orden = Orden}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaOrdenes()
        Orden("OPR-1", "OPR900", 1000)
        Orden("OPR-2", "OPR900", 2000)
        Dim Op As New OrdenesProduccion
        Op.CargarEncabezado("OPR-1")
        Op.Observaciones = "Urgente"
        Op.Valor = 1500
        Op.ModificarEncabezado("OPR-1")

        Dim Cargada As New OrdenesProduccion
        Cargada.CargarEncabezado("OPR-1")
        Assert.Equal("Urgente", Cargada.Observaciones)
        Assert.Equal(1500D, Cargada.Valor)
        Assert.Equal(#3/10/2024#, Cargada.FechaDespacho)
        Assert.Equal(2, Op.ListarPorNit("OPR900").Rows.Count)
        ' ListarPorNumero matches on the prefix and returns OPR-1 before OPR-2.
        Assert.Equal(New String() {"OPR-1", "OPR-2"}, Op.ListarPorNumero("OPR-").Rows.Cast(Of DataRow)().Select(Function(F) F("Numero").ToString()))
        Assert.Equal(0, Op.ListarPorNumero("OPRZZ").Rows.Count)
        Assert.False(Op.ValidarExistencia("OPR-9"))

        ' Eliminar voids the order: it stays, marked Anulado
        Op.Eliminar("OPR-2")
        ' The voided order still counts as existing, and its value of 2000 stays as it was.
        Assert.True(Op.ValidarExistenciaPedido("OPR-2"))
        Cargada.CargarEncabezado("OPR-2")
        Assert.True(Cargada.Anulado)
        Assert.Equal(2000D, Cargada.Valor)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLineasEnElOrdenDado()
        ' The header value is 0 and has no link to the line subtotals.
        Orden("OPD-3", "OPR901", 0)
        Linea("OPD-3", "R2", 5, 2)
        Linea("OPD-3", "R1", 3, 1)
        Linea("OPD-3", "R1", 7, 3)
        Dim Detalle As New DetallesOrdenesProduccion
        Dim Lineas As DataTable = Detalle.CargarDetalles("OPD-3")
        ' The lines come back sorted by their sequence value (R1 with 1, R2 with 2, R1 with 3),
        ' not in the order they were inserted.
        Assert.Equal(New Object() {"R1", "R2", "R1"}, Lineas.Rows.Cast(Of DataRow)().Select(Function(F) F("Referencia")))

        ' CargarDetalleLinea takes the first line (lowest id) of a repeated reference
        Detalle.CargarDetalleLinea("OPD-3", "R1")
        Assert.Equal(CInt(Lineas.Rows(0)("Id")), Detalle.Id)
        ' This is the R1 line with sequence 1: 3 × 100 = 300.
        Assert.Equal(300D, Detalle.Subtotal)

        ' Rows(1) is the R2 line, inserted with quantity 5 and sequence 2.
        Dim Id As Integer = CInt(Lineas.Rows(1)("Id"))
        Detalle.CargarDetalle(Id)
        Detalle.Cantidad = 8
        Detalle.Modificar(Id)
        Dim Cargado As New DetallesOrdenesProduccion
        Cargado.CargarDetalle(Id)
        Assert.Equal(8D, Cargado.Cantidad)
        Assert.Equal(2D, Cargado.Aumento)
        ' Subtotal stays at 500 (5 × 100) after Cantidad changes to 8, because Modificar does not
        ' recompute it; Aumento keeps its value of 2.
        Assert.Equal(500D, Cargado.Subtotal)

        Detalle.AgregarDetalleEliminar(Id)
        Detalle.AgregarDetalleEliminar(CInt(Lineas.Rows(0)("Id")))
        Detalle.Eliminar()
        Assert.Equal(0, Detalle.DetallesEliminados.Count)
        ' The only line left is the R1 line with sequence 3 and quantity 7.
        Assert.Equal(7D, CDec(Detalle.CargarDetalles("OPD-3").Rows.Cast(Of DataRow)().Single()("Cantidad")))
    End Sub

End Class
