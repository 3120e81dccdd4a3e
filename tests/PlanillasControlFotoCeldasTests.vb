''' <summary>
''' Tests the delivery sheets and their per-company delivery lines. Insertar on a sheet returns its
''' new Consecutivo. That number then keys Cargar, Modificar, ListarPorCodigo, ValidarExistencia and
''' Eliminar, and it also links each delivery line to its sheet. Lines are deleted either one at a
''' time by Id, or by queuing Ids and calling Eliminar with no arguments.
''' </summary>
<Collection("BaseDatos")>
Public Class PlanillasControlFotoCeldasTests

    ''' <summary>
    ''' Reviso and Aprobo are fixed, so sheets differ only by QuienEntrega.
    ''' </summary>
    Private Shared Function Planilla(ByVal QuienEntrega As String) As Integer
        Return New PlanillasControlFotoCeldasBO With {.Fecha = #4/7/2025#, .QuienEntrega = QuienEntrega, .Reviso = "Luis", .Aprobo = "Marta"}.Insertar()
    End Function

    <Fact>
    Public Sub NumeraModificaBuscaYEliminaPlanillasDeEntrega()
        Dim Primera As Integer = Planilla("PCF-Pedro")
        Dim Segunda As Integer = Planilla("PCF-Juan")
        ' Consecutives grow with each insert, so the second sheet gets the higher number.
        Assert.True(Segunda > Primera)
        Dim Control As New PlanillasControlFotoCeldasBO
        Control.Cargar(Primera)
        Control.QuienEntrega = "PCF-Pablo"
        Control.Fecha = #4/8/2025#
        Control.Modificar(Primera)

        Dim Cargada As New PlanillasControlFotoCeldasBO
        Cargada.Cargar(Primera)
        Assert.Equal("PCF-Pablo", Cargada.QuienEntrega)
        Assert.Equal(#4/8/2025#, Cargada.Fecha)
        Assert.Equal("Marta", Cargada.Aprobo)
        ' The row is picked by its Consecutivo rather than by its position in the result.
        Assert.Equal("PCF-Juan", Control.ListarPorCodigo(Segunda).Rows.Cast(Of DataRow)().First(Function(F) CInt(F("Consecutivo")) = Segunda)("QuienEntrega"))
        Assert.Contains(Primera, Control.ListarTodos().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        Control.Eliminar(Segunda)
        Assert.False(Control.ValidarExistencia(Segunda))
        Assert.True(Control.ValidarExistencia(Primera))
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaEntregasDeUnaPlanilla()
        Dim Consecutivo As Integer = Planilla("PCFD")
        For Each Empresa As String In {"Codensa", "EPM", "Emcali"}
            Call New DetallesPlanillasControlFotoCeldasBO With {.Consecutivo = Consecutivo, .Empresa = Empresa, .NumeroOrden = "OPE-1",
                .QuienRecibe = "Bodega " & Empresa, .Estado = "ENTREGADO", .Fecha = #4/9/2025#, .NumeroCajas = 12, .Firma = "ok"}.Insertar()
        Next
        Dim Detalle As New DetallesPlanillasControlFotoCeldasBO
        ' Ids come back in insertion order, so Ids(1) is the EPM line.
        Dim Ids As Integer() = Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))).ToArray()
        Assert.Equal(3, Ids.Length)

        Detalle.Cargar(Ids(1))
        Assert.Equal("EPM", Detalle.Empresa)
        Detalle.NumeroCajas = 10
        Detalle.Estado = "DEVUELTO"
        Detalle.Modificar(Ids(1))
        Dim Cargado As New DetallesPlanillasControlFotoCeldasBO
        Cargado.Cargar(Ids(1))
        Assert.Equal(10D, Cargado.NumeroCajas)
        Assert.Equal("DEVUELTO", Cargado.Estado)
        Assert.Equal(Consecutivo, Cargado.Consecutivo)
        ' With no argument, ListarPorCodigo searches by the Id loaded into Cargado.
        Assert.Contains(Ids(1), Cargado.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))))
        ' Only a lower bound is checked, because the table can hold lines of other sheets.
        Assert.True(Cargado.ListarTodos().Rows.Count >= 3)

        ' Ids(0) is deleted directly and Ids(2) through the queue, leaving only the EPM line.
        Detalle.Eliminar(Ids(0))
        Detalle.AgregarDetalleEliminar(Ids(2))
        Detalle.Eliminar()
        Assert.False(Detalle.ValidarExistencia(Ids(2)))
        Assert.Equal("EPM", Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Single()("Empresa"))
    End Sub

End Class
