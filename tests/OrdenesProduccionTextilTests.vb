''' <summary>
''' These tests cover textile production orders and their fabric lines. Headers are keyed by number
''' and hold two fabric code and consumption slots, T1 and T6. Lines carry a quantity and a per-unit
''' consumption, and their subtotal is supplied by the caller. Eliminar on a header voids it, and
''' queued line ids are deleted from the lines.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenesProduccionTextilTests

    Private Shared Sub Orden(ByVal Numero As String, ByVal Referencia As String)
        ' Only the T1 and T6 fabric slots are filled, and the reload checks T1Consumo and
        ' T6Codigo.
        Call New OrdenesProduccionTextil With {.Numero = Numero, .TipoOrden = "CORTE", .Nit = "OPT900", .Mes = "2024-04", .Fecha = #4/1/2024#,
            .FechaEntrega = #4/20/2024#, .FechaCreacion = #4/1/2024#, .Referencia = Referencia, .Campaña = "Verano",
            .T1Codigo = "TELA1", .T1Consumo = 1.25D, .T6Codigo = "TELA6", .T6Consumo = 0.5D}.InsertarEncabezado()
    End Sub

    Private Shared Sub Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal)
        ' ConsumoSubtotal is Cantidad × 1.5, for example 10 gives 15 and 4 gives 6.
        Call New DetallesOrdenesProduccionTextil With {.Numero = Numero, .Referencia = Referencia, .Asignacion = "TELA",
            .Cantidad = Cantidad, .Consumo = 1.5D, .ConsumoSubtotal = Cantidad * 1.5D, .Lote = "L1", .Rollo = "7"}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaOrdenesTextiles()
        Orden("OPT-1", "CAMISA")
        Orden("OPT-2", "PANTALON")
        Dim Op As New OrdenesProduccionTextil
        Op.CargarEncabezado("OPT-1")
        Assert.Equal("TELA6", Op.T6Codigo)
        Op.MetrosUtilizados = 120.5D
        Op.Campaña = "Invierno"
        Op.ModificarEncabezado("OPT-1")

        Dim Cargada As New OrdenesProduccionTextil
        Cargada.CargarEncabezado("OPT-1")
        Assert.Equal(120.5D, Cargada.MetrosUtilizados)
        Assert.Equal("Invierno", Cargada.Campaña)
        Assert.Equal(1.25D, Cargada.T1Consumo)
        Assert.Equal(#4/20/2024#, Cargada.FechaEntrega)
        Assert.Equal(New Object() {"OPT-1", "OPT-2"}, Op.ListarPorNumero("OPT-").Rows.Cast(Of DataRow)().Select(Function(F) F("Numero")))
        ' ListarTodos is expected to return OPT-2, the later of the two inserts, as its first row.
        Assert.Equal("OPT-2", Op.ListarTodos().Rows(0)("Numero"))
        Assert.False(Op.ValidarExistencia("OPT-9"))

        Op.Eliminar("OPT-2")
        ' The voided order can still be found through ValidarExistenciaOrdenConfeccion.
        Assert.True(Op.ValidarExistenciaOrdenConfeccion("OPT-2"))
        Cargada.CargarEncabezado("OPT-2")
        Assert.True(Cargada.Anulado)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLineasDeTela()
        Orden("OPTD-1", "FALDA")
        Linea("OPTD-1", "TELA1", 10)
        Linea("OPTD-1", "TELA2", 4)
        Dim Detalle As New DetallesOrdenesProduccionTextil
        Dim Lineas As DataTable = Detalle.CargarDetalles("OPTD-1")
        Assert.Equal(New Object() {"TELA1", "TELA2"}, Lineas.Rows.Cast(Of DataRow)().Select(Function(F) F("Referencia")))

        Detalle.CargarDetalleLinea("OPTD-1", "TELA2")
        Assert.Equal(6D, Detalle.ConsumoSubtotal)
        Detalle.Cantidad = 6
        ' The subtotal is kept consistent by hand: 6 × 1.5 = 9.
        Detalle.ConsumoSubtotal = 9
        Detalle.Modificar(Detalle.Id)
        Dim Cargado As New DetallesOrdenesProduccionTextil
        ' Rows(1) is the TELA2 line, the same one that Detalle loaded and changed.
        Cargado.CargarDetalle(CInt(Lineas.Rows(1)("Id")))
        Assert.Equal(9D, Cargado.ConsumoSubtotal)
        Assert.Equal("7", Cargado.Rollo)

        Detalle.AgregarDetalleEliminar(Cargado.Id)
        Detalle.Eliminar()
        ' Only TELA1 remains.
        Assert.Equal(1, Detalle.CargarDetalles("OPTD-1").Rows.Count)
    End Sub

End Class
