''' <summary>
''' Integration test, run in the "BaseDatos" collection, that takes verification headers and their
''' readings through insert, load, modify, list and delete. One object inserts two headers, and a
''' second instance edits the first. Two readings are then attached to the first header. Readings
''' are removed before the headers.
''' </summary>
<Collection("BaseDatos")>
Public Class VerificacionConductorEstanadoTests

    <Fact>
    Public Sub RegistraModificaYEliminaVerificacionesConSusLecturas()
        Dim Verificacion As New VerificacionConductorEstañadoBO With {.Fecha = New Date(2024, 8, 5), .Reviso = "VCE1", .MuestraVerificar = "Cable 12 AWG"}
        Dim Primera As Integer = Verificacion.Insertar()
        Verificacion.Reviso = "VCE2"
        ' Calling Insertar again on the same object creates a second header, and Segunda receives
        ' its id.
        Dim Segunda As Integer = Verificacion.Insertar()

        Dim Cargada As New VerificacionConductorEstañadoBO
        Cargada.Cargar(Primera)
        Assert.Equal("Cable 12 AWG", Cargada.MuestraVerificar)
        Cargada.Aprobo = "Produccion"
        Cargada.Modificar(Primera)
        Verificacion.Cargar(Primera)
        Assert.Equal("Produccion", Verificacion.Aprobo)
        Assert.Equal(Segunda, CInt(Verificacion.ListarPorCodigo(Segunda).Rows(0)("Consecutivo")))
        ' Only rows with Reviso starting "VCE" are counted, so rows the test did not insert do not
        ' change the expected count of two.
        Assert.Equal(2, Verificacion.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(Fila) CStr(Fila("Reviso")).StartsWith("VCE")))

        Dim Lectura As New DetallesVerificacionConductorEstañadoBO With {.Consecutivo = Primera, .Fecha = New Date(2024, 8, 5), .Hora = New Date(2024, 8, 5, 7, 30, 0),
            .Punta1L = "OK", .Punta2L = "OK", .Responsable = "Turno 1"}
        Lectura.Insertar()
        Lectura.Hora = New Date(2024, 8, 5, 14, 0, 0)
        Lectura.Responsable = "Turno 2"
        Lectura.Insertar()
        Dim Ids() As Integer = Lectura.CargarDetalles(Primera).Rows.Cast(Of DataRow)().Select(Function(Fila) CInt(Fila("Id"))).ToArray()
        Assert.Equal(2, Ids.Length)

        ' Modificar changes the reading but leaves it on its header.
        Lectura.Cargar(Ids(1))
        Assert.Equal(New Date(2024, 8, 5, 14, 0, 0), Lectura.Hora)
        Lectura.Consecutivo = Segunda
        Lectura.Punta2D = "Falla"
        Lectura.Modificar(Ids(1))
        Assert.Equal(0, Lectura.CargarDetalles(Segunda).Rows.Count)
        Assert.Equal("Falla", Lectura.ListarPorCodigo().Rows(0)("Punta2D"))

        ' Ids(0) is queued here and removed by the parameterless Eliminar, which leaves only the
        ' 14:00 reading under Primera.
        Lectura.AgregarDetalleEliminar(Ids(0))
        Lectura.Eliminar()
        Assert.Equal({Ids(1)}, Lectura.ListarTodos().Rows.Cast(Of DataRow)().Where(Function(Fila) CInt(Fila("Consecutivo")) = Primera).Select(Function(Fila) CInt(Fila("Id"))))
        ' The last reading goes by id before either header is deleted.
        Lectura.Eliminar(Ids(1))
        Assert.False(Lectura.ValidarExistencia(Ids(1)))
        Verificacion.Eliminar(Primera)
        Verificacion.Eliminar(Segunda)
        Assert.False(Verificacion.ValidarExistencia(Primera))
    End Sub

End Class
