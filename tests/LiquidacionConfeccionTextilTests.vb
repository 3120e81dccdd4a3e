''' <summary>
''' Exercises the confection settlement header and its process lines against the shared database.
''' The class sits in the xUnit "BaseDatos" collection, so it does not run in parallel with the
''' other database tests. Each test writes its own rows through the entity's insert methods, then
''' reloads them into a fresh object, so the asserts read what was stored rather than fields left in
''' memory. Deleting a header is expected to void it, while deleting lines removes them.
''' </summary>
<Collection("BaseDatos")>
Public Class LiquidacionConfeccionTextilTests

    ''' <summary>
    ''' Only the number and the garment total vary. Every other header field is fixed, so the reload
    ''' asserts can check that fields the update did not touch survive it.
    ''' </summary>
    Private Shared Sub Liquidacion(ByVal Numero As String, ByVal Prendas As Decimal)
        Call New LiquidacionConfeccionTextil With {.Numero = Numero, .TipoOrden = "LQC", .Nit = "LQC900", .Mes = "2024-07", .Fecha = #7/1/2024#,
            .FechaEntrega = #7/15/2024#, .FechaCreacion = #7/1/2024#, .Referencia = "BLUSA", .BodegaLiquidacion = "04", .Bodega = "01",
            .TotalPrendasConfeccionar = Prendas, .Campaña = "Escolar", .OrdenProduccionTextil = "OCF-X"}.InsertarEncabezado()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaLiquidacionesDeConfeccion()
        Liquidacion("LQC-1", 300)
        Liquidacion("LQC-2", 120)
        Dim Lq As New LiquidacionConfeccionTextil
        Lq.CargarEncabezado("LQC-1")
        Lq.TotalPrendasConfeccionar = 290
        Lq.Observaciones = "Faltan 10"
        Lq.ModificarEncabezado("LQC-1")

        Dim Cargada As New LiquidacionConfeccionTextil
        Cargada.CargarEncabezado("LQC-1")
        Assert.Equal(290D, Cargada.TotalPrendasConfeccionar)
        Assert.Equal("Faltan 10", Cargada.Observaciones)
        Assert.Equal("Escolar", Cargada.Campaña)
        Assert.Equal(#7/15/2024#, Cargada.FechaEntrega)
        ' The prefix "LQC-" matches both headers, so the search is expected to act as a
        ' starts-with match.
        Assert.Equal(2, Lq.ListarPorNumero("LQC-").Rows.Count)
        Assert.Equal("LQC-2", Lq.ListarTodos().Rows(0)("Numero"))
        Assert.False(Lq.ValidarExistencia("LQC-9"))

        ' The header is expected to stay in the table marked void, hence the existence check and
        ' the Anulado assert afterwards.
        Lq.Eliminar("LQC-2")
        Assert.True(Lq.ValidarExistenciaPedido("LQC-2"))
        Cargada.CargarEncabezado("LQC-2")
        Assert.True(Cargada.Anulado)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLineasDeProceso()
        For Each Referencia As String In {"COSTURA", "PLANCHADO"}
            Call New DetallesLiquidacionConfeccionTextil With {.Numero = "LQCD-1", .Referencia = Referencia, .Cantidad = 100,
                .CantidadEntregada = 95, .Valor = 300, .CostoTotalProceso = 28500, .Observaciones = 5}.InsertarDetalle()
        Next
        Dim Detalle As New DetallesLiquidacionConfeccionTextil
        Detalle.CargarDetalleLinea("LQCD-1", "PLANCHADO")
        Assert.Equal(28500D, Detalle.CostoTotalProceso)
        ' CostoTotalProceso was inserted as 95 delivered × 300 = 28500, and the test keeps it
        ' consistent by hand: 98 × 300 = 29400.
        Detalle.CantidadEntregada = 98
        Detalle.CostoTotalProceso = 29400
        Detalle.Modificar(Detalle.Id)
        Dim Cargado As New DetallesLiquidacionConfeccionTextil
        Cargado.CargarDetalle(Detalle.Id)
        Assert.Equal(98D, Cargado.CantidadEntregada)
        Assert.Equal(5, Cargado.Observaciones)

        ' Lines are removed in two steps: AgregarDetalleEliminar queues an Id and Eliminar deletes
        ' what is queued. Single also fails unless exactly one line remains.
        Detalle.AgregarDetalleEliminar(Detalle.Id)
        Detalle.Eliminar()
        Assert.Equal("COSTURA", Detalle.CargarDetalles("LQCD-1").Rows.Cast(Of DataRow)().Single()("Referencia"))
    End Sub

End Class
