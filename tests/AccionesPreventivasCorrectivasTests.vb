''' <summary>
''' Runs one preventive or corrective action through insert, load, change, search and delete against
''' the shared test database. Both rows start their ProblemaReal with "APC", and that prefix is how
''' the test finds its own rows and their Consecutivo numbers in the full listing.
''' </summary>
<Collection("BaseDatos")>
Public Class AccionesPreventivasCorrectivasTests

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaAcciones()
        Dim Accion As New AccionesPreventivasCorrectivasBO With {.Fecha = New Date(2024, 3, 1), .TipoAccion = "AP1", .ProblemaReal = "APC soldadura fria",
            .TipoCausa = "C1", .Empleado = "E1", .FechaEjecucion = New Date(2024, 3, 10), .Eficaz = 1}
        Accion.Insertar()
        Accion.ProblemaReal = "APC cable pelado"
        ' The same object is inserted again after one field changes, and the count check below
        ' expects two rows, so each Insertar must add a new row.
        Accion.Insertar()

        ' Insertar does not give the number back: the caller finds it in the listing.
        Dim Numeros As List(Of Integer) = (From Fila In Accion.ListarTodos().Rows.Cast(Of DataRow)()
                                           Where CStr(Fila("ProblemaReal")).StartsWith("APC")
                                           Select CInt(Fila("Consecutivo"))).ToList()
        Assert.Equal(2, Numeros.Count)

        Dim Cargada As New AccionesPreventivasCorrectivasBO
        Cargada.Cargar(Numeros(0))
        Assert.Equal("APC soldadura fria", Cargada.ProblemaReal)
        Cargada.Correccion = "Resoldar"
        Cargada.Eficaz = 0
        ' Cargada was filled by Cargar first, so the checks below show that FechaEjecucion kept
        ' its stored value through Modificar.
        Cargada.Modificar(Numeros(0))
        Accion.Cargar(Numeros(0))
        Assert.Equal("Resoldar", Accion.Correccion)
        Assert.Equal(New Date(2024, 3, 10), Accion.FechaEjecucion)
        ' Eficaz was 1 at insert, so reading 0 back shows that a zero value is written and read as
        ' 0.
        Assert.Equal(0, Accion.Eficaz)

        ' ListarPorCodigo searches the Consecutivo property.
        Accion.Consecutivo = Numeros(1)
        Assert.Contains(Numeros(1), Accion.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(Fila) CInt(Fila("Consecutivo"))))

        Accion.Eliminar(Numeros(0))
        Accion.Eliminar(Numeros(1))
        Assert.False(Accion.ValidarExistencia(Numeros(1)))
        ' A negative number is outside the numbers this test obtained, so it exercises the
        ' not-found answer.
        Assert.False(Accion.ValidarExistencia(-1))
    End Sub

End Class
