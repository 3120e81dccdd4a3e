''' <summary>
''' Covers the fabric settlement header, which is keyed by number and linked to a production order,
''' and its per-roll lines. The header test checks that an update changes only the fields it sets,
''' that lookups by order and by number prefix work, and that deleting voids the header instead of
''' removing it. The line test stores two rolls under one reference, checks which one a reference
''' lookup picks, then edits and deletes by Id.
''' </summary>
<Collection("BaseDatos")>
Public Class LiquidacionTextilTests

    ''' <summary>
    ''' The same amount goes to TotalTelaLiquidada and T1Consumo, so after the total is edited the
    ''' two can be told apart.
    ''' </summary>
    Private Shared Sub Liquidacion(ByVal Numero As String, ByVal Orden As String, ByVal Tela As Decimal)
        Call New LiquidacionTextil With {.Numero = Numero, .TipoOrden = "LIQ", .Nit = "LQT900", .Mes = "2024-06", .Fecha = #6/3/2024#,
            .FechaEntrega = #6/3/2024#, .FechaCreacion = #6/3/2024#, .Referencia = "CAMISA", .BodegaLiquidacion = "03", .Bodega = "01",
            .OrdenProduccionTextil = Orden, .TotalTelaLiquidada = Tela, .T1Codigo = "TELA1", .T1Consumo = Tela}.InsertarEncabezado()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaLiquidaciones()
        Liquidacion("LQT-1", "OPT-A", 95.5D)
        Liquidacion("LQT-2", "OPT-B", 40)
        Dim Lq As New LiquidacionTextil
        Lq.CargarEncabezado("LQT-1")
        Lq.TotalTelaLiquidada = 97.25D
        Lq.ConsumoLiquidar = 100
        Lq.ModificarEncabezado("LQT-1")

        Dim Cargada As New LiquidacionTextil
        Cargada.CargarEncabezado("LQT-1")
        Assert.Equal(97.25D, Cargada.TotalTelaLiquidada)
        Assert.Equal(100D, Cargada.ConsumoLiquidar)
        Assert.Equal("03", Cargada.BodegaLiquidacion)
        ' T1Consumo keeps 95.5 while the total moved to 97.25, so the update is expected not to
        ' recompute it.
        Assert.Equal(95.5D, Cargada.T1Consumo)
        ' Lookup is by production order: OPT-B was stored with LQT-2, and OPT-Z was never stored.
        Assert.True(Lq.ValidarExistenciaOrdenConfeccion("OPT-B"))
        Assert.False(Lq.ValidarExistenciaOrdenConfeccion("OPT-Z"))
        ' ListarPorNumero is expected in ascending number order, while ListarTodos below is
        ' expected to put LQT-2 first.
        Assert.Equal(New Object() {"LQT-1", "LQT-2"}, Lq.ListarPorNumero("LQT-").Rows.Cast(Of DataRow)().Select(Function(F) F("Numero")))
        Assert.Equal("LQT-2", Lq.ListarTodos().Rows(0)("Numero"))

        Lq.Eliminar("LQT-2")
        Assert.True(Lq.ValidarExistenciaPedido("LQT-2"))
        Cargada.CargarEncabezado("LQT-2")
        Assert.True(Cargada.Anulado)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLineasLiquidadas()
        For Each Rollo As String In {"1", "2"}
            Call New DetallesLiquidacionTextil With {.Numero = "LQTD-1", .Referencia = "TELA1", .Rollo = Rollo, .Tela = "TELA1",
                .Cantidad = 50, .CantidadLiquidar = 48, .DesperdicioProceso = 1.5D, .SobranteRollo = 0.5D, .Observaciones = "Orillo manchado"}.InsertarDetalle()
        Next
        Dim Detalle As New DetallesLiquidacionTextil
        Dim Lineas As DataTable = Detalle.CargarDetalles("LQTD-1")
        ' Both lines share reference TELA1. The asserts expect the loaded line to be roll 1, the
        ' first row CargarDetalles returns, together with its Id.
        Detalle.CargarDetalleLinea("LQTD-1", "TELA1")
        Assert.Equal("1", Detalle.Rollo)
        Assert.Equal(CInt(Lineas.Rows(0)("Id")), Detalle.Id)
        Assert.Equal("Orillo manchado", Detalle.Observaciones)

        Detalle.TelaFaltante = 2
        Detalle.Modificar(Detalle.Id)
        Dim Cargado As New DetallesLiquidacionTextil
        Cargado.CargarDetalle(Detalle.Id)
        Assert.Equal(2D, Cargado.TelaFaltante)
        Assert.Equal(1.5D, Cargado.DesperdicioProceso)

        Detalle.AgregarDetalleEliminar(Detalle.Id)
        Detalle.Eliminar()
        ' After roll 1's Id is deleted, only roll 2 is left.
        Assert.Equal("2", Detalle.CargarDetalles("LQTD-1").Rows.Cast(Of DataRow)().Single()("Rollo"))
    End Sub

End Class
