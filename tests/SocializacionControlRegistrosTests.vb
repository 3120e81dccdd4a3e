''' <summary>
''' Walks control-register requests through insert, load, edit, search and delete, keyed by a
''' Consecutivo the caller chooses.
''' </summary>
<Collection("BaseDatos")>
Public Class SocializacionControlRegistrosTests

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaSolicitudes()
        ' Insertar gives nothing back: the caller sets the Consecutivo.
        Dim Solicitud As New SocializacionControlRegistrosBO With {.Consecutivo = 9701, .Fecha = New Date(2024, 7, 1), .TipoSolicitud = 1,
            .TipoArchivoDocumento = 2, .Solicitante = "Calidad", .CambiosRealizar = "Nueva version", .AproboSolicitud = 0}
        Solicitud.Insertar()
        ' The same object is inserted again under a new key, giving a second row that differs only
        ' in Consecutivo and TipoSolicitud.
        Solicitud.Consecutivo = 9702
        Solicitud.TipoSolicitud = 2
        Solicitud.Insertar()

        Dim Cargada As New SocializacionControlRegistrosBO
        Cargada.Cargar(9701)
        Assert.Equal("Nueva version", Cargada.CambiosRealizar)
        Assert.Equal(2, Cargada.TipoArchivoDocumento)
        Cargada.AproboSolicitud = 1
        Cargada.Elaboro = "Jefe"
        Cargada.Modificar(9701)
        ' Reloading into the first object overwrites its fields with the stored row, so the checks
        ' see what Modificar wrote.
        Solicitud.Cargar(9701)
        Assert.Equal(1, Solicitud.AproboSolicitud)
        Assert.Equal("Jefe", Solicitud.Elaboro)

        ' ListarPorCodigo("970") is expected to return both keys, in ascending order.
        Assert.Equal({9701, 9702}, Solicitud.ListarPorCodigo("970").Rows.Cast(Of DataRow)().Select(Function(Fila) CInt(Fila("Consecutivo"))))
        Assert.Equal(2, CInt(Solicitud.ListarTodos().Select("Consecutivo = 9702")(0)("TipoSolicitud")))

        Solicitud.Eliminar(9701)
        Solicitud.Eliminar(9702)
        Assert.False(Solicitud.ValidarExistencia(9702))
        Assert.Equal(0, Solicitud.ListarPorCodigo("970").Rows.Count)
    End Sub

End Class
