''' <summary>
''' Tests ControlProcesoInyeccionBO planillas and their DetallesControlProcesoInyeccionBO readings.
''' Planilla inserts a header and returns the Consecutivo that Insertar yields. Lectura attaches a
''' reading to that Consecutivo, so a planilla must exist before its readings. One test edits,
''' searches and deletes planillas; the other edits readings and removes them both one at a time and
''' through the pending-delete list.
''' </summary>
<Collection("BaseDatos")>
Public Class ControlProcesoInyeccionTests

    Private Shared Function Planilla(ByVal NumeroOrden As String, ByVal Unidades As Decimal) As Integer
        ' Insertar returns the new Consecutivo directly, so no listing is needed to find it.
        Return New ControlProcesoInyeccionBO With {.FechaInicio = #12/2/2024 6:00:00 AM#, .FechaFinal = #12/2/2024 2:00:00 PM#,
            .NumeroOrden = NumeroOrden, .NumeroLotePolicarbonato = "PC-1", .Unidades = Unidades, .Tipo = "TAPA", .Operario = "Ana"}.Insertar()
    End Function

    Private Shared Sub Lectura(ByVal Consecutivo As Integer, ByVal Hora As Date, ByVal M1 As String)
        ' Call is needed to invoke Insertar on a New expression as a statement. Only Hora and M1
        ' vary between readings, so those two fields tell the readings apart.
        Call New DetallesControlProcesoInyeccionBO With {.Consecutivo = Consecutivo, .Fecha = Hora.Date, .Hora = Hora, .M1 = M1, .MD1 = "0.2",
            .T1 = "210", .T5 = "230", .Firma = "Ana"}.Insertar()
    End Sub

    <Fact>
    Public Sub NumeraModificaBuscaYEliminaPlanillasDeProceso()
        Dim Primera As Integer = Planilla("CPI-1", 800)
        Dim Segunda As Integer = Planilla("CPI-2", 500)
        Dim Control As New ControlProcesoInyeccionBO
        Control.Cargar(Primera)
        Control.Unidades = 780
        Control.Observaciones = "Rebaba en 20 piezas"
        Control.Modificar(Primera)

        Dim Cargada As New ControlProcesoInyeccionBO
        Cargada.Cargar(Primera)
        Assert.Equal(Primera, Cargada.Consecutivo)
        Assert.Equal(780D, Cargada.Unidades)
        Assert.Equal("Rebaba en 20 piezas", Cargada.Observaciones)
        ' FechaFinal reached the edited instance only through Cargar, so this shows the
        ' load-then-Modificar round trip keeps fields the test did not touch.
        Assert.Equal(#12/2/2024 2:00:00 PM#, Cargada.FechaFinal)
        Assert.Contains(Segunda, Control.ListarPorCodigo(Segunda).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))
        ' The prefix includes the hyphen, so the CPID-1 planilla of the other test, which starts
        ' with CPI but not with CPI-, is not counted.
        Assert.Equal(2, Control.ListarTodos().Rows.Cast(Of DataRow)().Where(Function(F) F("NumeroOrden").ToString().StartsWith("CPI-")).Count())

        Control.Eliminar(Segunda)
        Assert.False(Control.ValidarExistencia(Segunda))
        Assert.True(Control.ValidarExistencia(Primera))
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLecturasDeUnaPlanilla()
        Dim Consecutivo As Integer = Planilla("CPID-1", 100)
        Lectura(Consecutivo, #12/3/2024 7:00:00 AM#, "1.10")
        Lectura(Consecutivo, #12/3/2024 8:00:00 AM#, "1.20")
        Lectura(Consecutivo, #12/3/2024 9:00:00 AM#, "1.30")
        Dim Detalle As New DetallesControlProcesoInyeccionBO
        ' The Ids come back in insertion order, so Ids(1) is the 8:00 reading, as the next asserts
        ' confirm.
        Dim Ids As Integer() = Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))).ToArray()
        Assert.Equal(3, Ids.Length)

        Detalle.Cargar(Ids(1))
        Assert.Equal(#12/3/2024 8:00:00 AM#, Detalle.Hora)
        Detalle.M2 = "0.95"
        Detalle.Modificar(Ids(1))
        Dim Cargado As New DetallesControlProcesoInyeccionBO
        Cargado.Cargar(Ids(1))
        Assert.Equal("0.95", Cargado.M2)
        Assert.Equal("1.20", Cargado.M1)
        ' ListarPorCodigo takes no argument here and searches from the state of the loaded
        ' reading.
        Assert.Contains(Ids(1), Cargado.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))))
        Assert.True(Cargado.ListarTodos().Rows.Count >= 3)

        ' Eliminar with an Id deletes one reading at once. AgregarDetalleEliminar only queues an
        ' Id, and the parameterless Eliminar then deletes the queued ones.
        Detalle.Eliminar(Ids(0))
        Detalle.AgregarDetalleEliminar(Ids(2))
        Detalle.Eliminar()
        Assert.False(Detalle.ValidarExistencia(Ids(2)))
        ' Single throws unless exactly one reading is left, so this fails if either delete path
        ' missed its row.
        Assert.Equal(Ids(1), CInt(Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Single()("Id")))
    End Sub

End Class
