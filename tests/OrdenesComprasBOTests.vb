''' <summary>
''' These tests cover purchase orders keyed by the consecutive number that Insertar returns, and
''' their lines. Lines point to the order through Consecutivo and are found again by id. The order
''' must outlive its lines: lines are queued and deleted first, then both orders are removed with
''' Eliminar.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenesComprasBOTests

    <Fact>
    Public Sub RegistraModificaYEliminaOrdenesConSusLineas()
        Dim Orden As New OrdenesComprasBO With {.Fecha = New Date(2024, 10, 7), .Cliente = "OCB1", .Reviso = "Compras"}
        ' Inserting the same object twice produces two separate rows, so Insertar does not tie the
        ' object to the first row it created.
        Dim Primera As Integer = Orden.Insertar()
        Orden.Cliente = "OCB2"
        Dim Segunda As Integer = Orden.Insertar()

        Dim Cargada As New OrdenesComprasBO
        Cargada.Cargar(Segunda)
        Assert.Equal("OCB2", Cargada.Cliente)
        Cargada.Aprobo = "Gerencia"
        Cargada.Modificar(Segunda)
        Orden.Cargar(Segunda)
        Assert.Equal("Gerencia", Orden.Aprobo)
        Assert.Equal(Primera, CInt(Orden.ListarPorCodigo(Primera.ToString()).Rows(0)("Consecutivo")))
        ' Exactly two OCB rows are expected, so any leftover OCB rows in the shared database would
        ' make this fail.
        Assert.Equal(2, Orden.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(Fila) CStr(Fila("Cliente")).StartsWith("OCB")))

        Dim Ids As New List(Of Integer)
        For Each Base As String In {"Base A", "Base B"}
            Dim Linea As New DetallesOrdenesComprasBO With {.Consecutivo = Segunda, .Temperatura = 21.5D, .BaseFotoCelda = Base, .X = 3, .Cantidad = 10D, .Total = 45000D}
            Linea.Insertar()
            ' Insertar returns nothing for a line, so the new id is read from the last row of
            ' ListarTodos; this assumes the newest line is listed last.
            Ids.Add(CInt(Linea.ListarTodos().Rows.Cast(Of DataRow)().Last()("Id")))
        Next
        Dim Detalle As New DetallesOrdenesComprasBO
        Detalle.Cargar(Ids(1))
        Assert.Equal("Base B", Detalle.BaseFotoCelda)
        Assert.Equal(Segunda, Detalle.Consecutivo)
        ' Total is kept as given, not worked out from Cantidad.
        Detalle.Cantidad = 12D
        Detalle.Observacion = "Urgente"
        Detalle.Modificar(Ids(1))
        Dim Fila1 As DataRow = Detalle.ListarPorCodigo().Rows(0)
        Assert.Equal(12D, CDec(Fila1("Cantidad")))
        ' Total keeps its inserted value of 45000 even though Cantidad is now 12.
        Assert.Equal(45000D, CDec(Fila1("Total")))

        Detalle.AgregarDetalleEliminar(Ids(0))
        Detalle.AgregarDetalleEliminar(Ids(1))
        Detalle.Eliminar()
        ' After Eliminar, the queue of ids to delete is empty again.
        Assert.Equal(0, Detalle.DetallesEliminados.Count)
        Assert.False(Detalle.ValidarExistencia(Ids(0)))
        Orden.Eliminar(Primera)
        Orden.Eliminar(Segunda)
        Assert.False(Orden.ValidarExistencia(Primera))
    End Sub

End Class
