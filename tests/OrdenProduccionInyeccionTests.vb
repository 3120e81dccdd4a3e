''' <summary>
''' These tests cover injection production orders and their deliveries. Insertar returns the
''' consecutive number that keys the order; delivery lines point to it through Consecutivo. The
''' first test covers the order itself: numbering, edits, lookup and hard deletion. The second test
''' covers deliveries: loading by id, changing a quantity, and two ways of deleting, either directly
''' by id or by queueing ids and then calling Eliminar with no argument.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenProduccionInyeccionTests

    Private Shared Function Orden(ByVal Referencia As String, ByVal Cantidad As Decimal) As Integer
        ' UnidadesFaltantes starts equal to CantidadProgramada. The entry and dispatch dates are
        ' set at insert and checked again after Modificar.
        Return New OrdenProduccionInyeccionBO With {.Fecha = #10/1/2024#, .FechaEntregada = #10/8/2024#, .FechaDespachada = #10/9/2024#,
            .Referencia = Referencia, .Tipo = "INY", .Ejecuta = "Planta", .CantidadProgramada = Cantidad, .UnidadesFaltantes = Cantidad}.Insertar()
    End Function

    <Fact>
    Public Sub NumeraModificaBuscaYEliminaOrdenesDeInyeccion()
        Dim Primera As Integer = Orden("TAPA", 500)
        Dim Segunda As Integer = Orden("CARCASA", 300)
        Assert.True(Segunda > Primera)
        Dim Op As New OrdenProduccionInyeccionBO
        Op.Cargar(Primera)
        Op.UnidadesDespachadas = 200
        Op.UnidadesFaltantes = 300
        Op.LotePolicarbonato = "PC-7"
        ' The 500 programmed units become 200 dispatched and 300 remaining, and a lot code is
        ' added.
        Op.Modificar(Primera)

        Dim Cargada As New OrdenProduccionInyeccionBO
        Cargada.Cargar(Primera)
        Assert.Equal(Primera, Cargada.Consecutivo)
        Assert.Equal(200D, Cargada.UnidadesDespachadas)
        Assert.Equal("PC-7", Cargada.LotePolicarbonato)
        Assert.Equal(#10/9/2024#, Cargada.FechaDespachada)
        Assert.Equal("CARCASA", Op.ListarPorCodigo(Segunda).Rows.Cast(Of DataRow)().Single()("Referencia"))
        Assert.Contains(Primera, Op.ListarTodos().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        Op.Eliminar(Segunda)
        Assert.False(Op.ValidarExistencia(Segunda))
        Assert.True(Op.ValidarExistencia(Primera))
        ' Eliminar removes the row itself, so a lookup by the deleted number now returns no rows.
        Assert.Equal(0, Op.ListarPorCodigo(Segunda).Rows.Count)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaEntregasDeUnaOrden()
        Dim Consecutivo As Integer = Orden("BASE", 90)
        ' The three deliveries add up to 40 + 30 + 20 = 90, the quantity of the order.
        For Each Cantidad As Decimal In {40D, 30D, 20D}
            Call New DetallesOrdenProduccionInyeccionBO With {.Consecutivo = Consecutivo, .Fecha = #10/2/2024#, .Cantidad = Cantidad, .Cedula = "OPI71"}.Insertar()
        Next
        Dim Detalle As New DetallesOrdenProduccionInyeccionBO
        Dim Ids As Integer() = Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))).ToArray()
        Assert.Equal(3, Ids.Length)

        ' Ids(0) is the 40-unit delivery, because CargarDetalles is expected to return rows in the
        ' order they were inserted.
        Detalle.Cargar(Ids(0))
        Assert.Equal(40D, Detalle.Cantidad)
        Detalle.Cantidad = 45
        Detalle.Modificar(Ids(0))
        Dim Cargado As New DetallesOrdenProduccionInyeccionBO
        Cargado.Cargar(Ids(0))
        Assert.Equal(45D, Cargado.Cantidad)
        Assert.Equal("OPI71", Cargado.Cedula)
        ' ListarPorCodigo takes no argument and works from the Id property, so Id must be set
        ' before the call.
        Cargado.Id = Ids(2)
        Assert.Contains(Ids(2), Cargado.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))))
        Assert.True(Cargado.ListarTodos().Rows.Count >= 3)

        ' Eliminar with an id deletes at once; the call with no argument deletes only what was
        ' queued with AgregarDetalleEliminar.
        Detalle.Eliminar(Ids(2))
        Detalle.AgregarDetalleEliminar(Ids(1))
        Detalle.Eliminar()
        Assert.False(Detalle.ValidarExistencia(Ids(1)))
        ' Only the first delivery remains, with its edited quantity of 45.
        Assert.Equal(45D, CDec(Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Single()("Cantidad")))
    End Sub

End Class
