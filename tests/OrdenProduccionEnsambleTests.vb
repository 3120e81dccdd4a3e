''' <summary>
''' These tests cover assembly production orders, whose key is the consecutive number that Insertar
''' returns. That number feeds Cargar, Modificar, ListarPorCodigo, Eliminar and ValidarExistencia in
''' turn. A later insert is expected to get a higher number.
''' </summary>
<Collection("BaseDatos")>
Public Class OrdenProduccionEnsambleTests

    Private Shared Function Orden(ByVal NumeroOrden As String, ByVal Unidades As Decimal) As Integer
        ' UnidadesFaltantes starts equal to Unidades. FechaEntrega is stored as text, while the
        ' three lot fields are dates.
        Return New OrdenProduccionEnsambleBO With {.Cliente = "OPE900", .Fecha = #11/4/2024#, .Unidades = Unidades, .NumeroOrden = NumeroOrden,
            .Referencia = "LAMPARA", .Mrp = "MRP-1", .UnidadesFaltantes = Unidades, .LoteCable = #11/1/2024#, .LotePolicarbonato = #11/2/2024#,
            .LoteLaton = #11/3/2024#, .VerificarEncaje = "SI", .FechaEntrega = "2024-11-20"}.Insertar()
    End Function

    <Fact>
    Public Sub NumeraModificaBuscaYEliminaOrdenesDeEnsamble()
        Dim Primera As Integer = Orden("OPE-1", 1000)
        Dim Segunda As Integer = Orden("OPE-2", 250)
        Assert.True(Segunda > Primera)
        Dim Op As New OrdenProduccionEnsambleBO
        Op.Cargar(Primera)
        Op.UnidadesDespachadas = 400
        Op.UnidadesFaltantes = 600
        Op.Despachado = "PARCIAL"
        ' The 1000 ordered units are split into 400 dispatched and 600 remaining; Modificar writes
        ' every loaded field back under Primera.
        Op.Modificar(Primera)

        Dim Cargada As New OrdenProduccionEnsambleBO
        Cargada.Cargar(Primera)
        Assert.Equal(Primera, Cargada.Consecutivo)
        Assert.Equal(600D, Cargada.UnidadesFaltantes)
        Assert.Equal("PARCIAL", Cargada.Despachado)
        Assert.Equal("2024-11-20", Cargada.FechaEntrega)
        Assert.Equal(#11/3/2024#, Cargada.LoteLaton)
        ' Looking up one consecutive number must yield exactly one row, because Single throws on
        ' zero rows or on several.
        Assert.Equal("OPE-2", Op.ListarPorCodigo(Segunda).Rows.Cast(Of DataRow)().Single()("NumeroOrden"))
        Assert.Contains(Segunda, Op.ListarTodos().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        ' After the deletion, ValidarExistencia turns false for the second order only, and the
        ' first order is untouched.
        Op.Eliminar(Segunda)
        Assert.False(Op.ValidarExistencia(Segunda))
        Assert.True(Op.ValidarExistencia(Primera))
    End Sub

End Class
