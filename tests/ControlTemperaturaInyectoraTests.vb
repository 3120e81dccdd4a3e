''' <summary>
''' Tests ControlTemperaturaInyectoraBO planillas and their hourly thermocouple readings in
''' DetallesControlTemperaturaInyectoraBO. Planilla returns the Consecutivo from Insertar, and each
''' reading is linked to a planilla through its Consecutivo field. The first test checks numbering,
''' editing, searching and deleting of planillas. The second edits one reading and removes the
''' others through both delete paths.
''' </summary>
<Collection("BaseDatos")>
Public Class ControlTemperaturaInyectoraTests

    Private Shared Function Planilla(ByVal Tipo As String) As Integer
        Return New ControlTemperaturaInyectoraBO With {.Fecha = #1/6/2025#, .Tipo = Tipo, .Reviso = "Luis", .Aprobo = "Marta"}.Insertar()
    End Function

    <Fact>
    Public Sub NumeraModificaBuscaYEliminaPlanillasDeTemperatura()
        Dim Primera As Integer = Planilla("CTI-A")
        Dim Segunda As Integer = Planilla("CTI-B")
        ' Consecutivos are expected to grow with each insert, so the later planilla has the larger
        ' number.
        Assert.True(Segunda > Primera)
        Dim Control As New ControlTemperaturaInyectoraBO
        Control.Cargar(Primera)
        Control.Observaciones = "Termocupla 3 cambiada"
        Control.Modificar(Primera)

        Dim Cargada As New ControlTemperaturaInyectoraBO
        Cargada.Cargar(Primera)
        Assert.Equal("Termocupla 3 cambiada", Cargada.Observaciones)
        Assert.Equal("CTI-A", Cargada.Tipo)
        ' The row is picked by Consecutivo rather than by position, so the check holds whatever
        ' else ListarPorCodigo returns.
        Assert.Equal("CTI-B", Control.ListarPorCodigo(Segunda).Rows.Cast(Of DataRow)().First(Function(F) CInt(F("Consecutivo")) = Segunda)("Tipo"))
        Assert.Contains(Primera, Control.ListarTodos().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        Control.Eliminar(Segunda)
        Assert.False(Control.ValidarExistencia(Segunda))
        Assert.True(Control.ValidarExistencia(Primera))
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLecturasDeTermocuplas()
        Dim Consecutivo As Integer = Planilla("CTID")
        ' The three readings at 6:00, 10:00 and 14:00 all carry Termocupla1 and Termocupla5.
        ' Termocupla3 is not set here and is filled in only by the edit below.
        For Each Hora As Date In {#1/7/2025 6:00:00 AM#, #1/7/2025 10:00:00 AM#, #1/7/2025 2:00:00 PM#}
            Call New DetallesControlTemperaturaInyectoraBO With {.Consecutivo = Consecutivo, .Fecha = Hora.Date, .Hora = Hora,
                .Termocupla1 = "200", .Termocupla5 = "240", .Firma = "Luis"}.Insertar()
        Next
        Dim Detalle As New DetallesControlTemperaturaInyectoraBO
        ' The Ids follow insertion order, so Ids(2) is the 14:00 reading.
        Dim Ids As Integer() = Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))).ToArray()
        Assert.Equal(3, Ids.Length)

        Detalle.Cargar(Ids(2))
        Assert.Equal(#1/7/2025 2:00:00 PM#, Detalle.Hora)
        Detalle.Termocupla3 = "215"
        Detalle.Modificar(Ids(2))
        Dim Cargado As New DetallesControlTemperaturaInyectoraBO
        Cargado.Cargar(Ids(2))
        Assert.Equal("215", Cargado.Termocupla3)
        ' Termocupla5 staying at 240 shows that Modificar keeps values that were loaded but not
        ' edited.
        Assert.Equal("240", Cargado.Termocupla5)
        Assert.Contains(Ids(2), Cargado.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))))
        Assert.True(Cargado.ListarTodos().Rows.Count >= 3)

        ' Ids(0) is deleted directly and Ids(1) through the queue, which leaves only Ids(2), as
        ' Single then demands.
        Detalle.Eliminar(Ids(0))
        Detalle.AgregarDetalleEliminar(Ids(1))
        Detalle.Eliminar()
        Assert.False(Detalle.ValidarExistencia(Ids(1)))
        Assert.Equal(Ids(2), CInt(Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Single()("Id")))
    End Sub

End Class
