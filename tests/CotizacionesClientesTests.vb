''' <summary>
''' Covers CotizacionesClientesBO quotations and their DetallesCotizacionesClientesBO lines, which
''' hang off a quotation's Consecutivo. Insertar returns that number, so one instance inserted twice
''' with a new Cliente yields two quotations. Lines are deleted before their quotation, first
''' through the queue and then directly, and the quotations are deleted last.
''' </summary>
<Collection("BaseDatos")>
Public Class CotizacionesClientesTests

    <Fact>
    Public Sub RegistraModificaYEliminaCotizacionesConSusLineas()
        Dim Cotizacion As New CotizacionesClientesBO With {.Fecha = New Date(2024, 9, 2), .Cliente = "CCL1"}
        Dim Primera As Integer = Cotizacion.Insertar()
        Cotizacion.Cliente = "CCL2"
        Dim Segunda As Integer = Cotizacion.Insertar()

        Dim Cargada As New CotizacionesClientesBO
        Cargada.Cargar(Primera)
        Assert.Equal("CCL1", Cargada.Cliente)
        Cargada.Aprobo = "Comercial"
        Cargada.Modificar(Primera)
        ' The first instance is reused for the reload, which replaces its Cliente CCL2 with the
        ' stored values of the first quotation.
        Cotizacion.Cargar(Primera)
        Assert.Equal("Comercial", Cotizacion.Aprobo)
        Assert.Equal(New Date(2024, 9, 2), Cotizacion.Fecha)
        Assert.Equal(Segunda, CInt(Cotizacion.ListarPorCodigo(Segunda.ToString()).Rows(0)("Consecutivo")))
        ' Counts the clients that begin with CCL and expects only the two inserted here.
        Assert.Equal(2, Cotizacion.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(Fila) CStr(Fila("Cliente")).StartsWith("CCL")))

        Dim Linea As New DetallesCotizacionesClientesBO With {.Consecutivo = Primera, .Referencia = "R-10", .Descripcion = "Cable", .Semestre1 = 1500.5D, .Semestre2 = 1600D}
        Linea.Insertar()
        Linea.Referencia = "R-20"
        Linea.Semestre1 = 820D
        Linea.Insertar()
        Dim Lineas As DataTable = Linea.CargarDetalles(Primera)
        ' CargarDetalles lists a quotation's lines in insertion order, and the reused Linea
        ' instance produced R-10 and then R-20.
        Assert.Equal({"R-10", "R-20"}, Lineas.Rows.Cast(Of DataRow)().Select(Function(Fila) CStr(Fila("Referencia"))))
        Dim Ids() As Integer = Lineas.Rows.Cast(Of DataRow)().Select(Function(Fila) CInt(Fila("Id"))).ToArray()

        Dim Detalle As New DetallesCotizacionesClientesBO
        Detalle.Cargar(Ids(0))
        Assert.Equal(1500.5D, Detalle.Semestre1)
        Detalle.Semestre2 = 1650.75D
        Detalle.Modificar(Ids(0))
        ' The parameterless ListarPorCodigo searches from the loaded line, and its first row is
        ' expected to be that line with the new Semestre2.
        Assert.Equal(1650.75D, CDec(Detalle.ListarPorCodigo().Rows(0)("Semestre2")))

        ' AgregarDetalleEliminar only queues Ids(1) and Eliminar() deletes it, while Ids(0) stays
        ' until it is removed by its Id.
        Detalle.AgregarDetalleEliminar(Ids(1))
        Detalle.Eliminar()
        Assert.True(Detalle.ValidarExistencia(Ids(0)))
        Assert.False(Detalle.ValidarExistencia(Ids(1)))
        Detalle.Eliminar(Ids(0))
        Assert.Equal(0, Detalle.CargarDetalles(Primera).Rows.Count)
        Cotizacion.Eliminar(Primera)
        Cotizacion.Eliminar(Segunda)
        Assert.False(Cotizacion.ValidarExistencia(Segunda))
    End Sub

End Class
