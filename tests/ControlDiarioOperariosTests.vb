''' <summary>
''' Exercises ControlDiarioOperariosBO against the shared database, and the BaseDatos collection
''' keeps it from running in parallel with the other database tests. Two records are registered,
''' then the first is loaded, edited and reloaded to confirm the changes persist while untouched
''' fields such as Empleado stay. A search finds the second record, and deleting the second must
''' leave the first in place. Registrar must run first, because it supplies the Consecutivo that
''' every later call is keyed on.
''' </summary>
<Collection("BaseDatos")>
Public Class ControlDiarioOperariosTests

    Private Shared Function Registrar(ByVal Empleado As String, ByVal Codigo As String, ByVal Inicio As Date, ByVal Fin As Date) As Integer
        Dim Control As New ControlDiarioOperariosBO With {.Fecha = Inicio.Date, .Codigo = Codigo, .Descripcion = "Operacion " & Codigo,
            .HoraInicio = Inicio, .HoraFin = Fin, .Orden = "OP-77", .Empleado = Empleado}
        Control.Insertar()
        ' Insertar returns nothing used here, so the new Consecutivo is read back as the last
        ' listed row for this employee. This relies on ListarTodos placing the newest row last and
        ' on each employee code being registered only once per test.
        Return CInt(Control.ListarTodos().Rows.Cast(Of DataRow)().Last(Function(F) F("Empleado").ToString() = Empleado)("Consecutivo"))
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaElControlDiario()
        Dim Primero As Integer = Registrar("CDO-1", "CORTE", #2/3/2025 7:00:00 AM#, #2/3/2025 9:30:00 AM#)
        Dim Segundo As Integer = Registrar("CDO-2", "PULIDO", #2/3/2025 9:30:00 AM#, #2/3/2025 12:00:00 PM#)
        Dim Control As New ControlDiarioOperariosBO
        Control.Cargar(Primero)
        Assert.Equal("CORTE", Control.Codigo)
        Control.HoraFin = #2/3/2025 10:00:00 AM#
        Control.OtrasActividades = "Limpieza"
        Control.Modificar(Primero)

        Dim Cargado As New ControlDiarioOperariosBO
        Cargado.Cargar(Primero)
        Assert.Equal(#2/3/2025 10:00:00 AM#, Cargado.HoraFin)
        Assert.Equal("Limpieza", Cargado.OtrasActividades)
        Assert.Equal("CDO-1", Cargado.Empleado)
        ' ListarPorCodigo takes no argument and searches by the instance's Consecutivo, so it is
        ' pointed at the second record before the call.
        Cargado.Consecutivo = Segundo
        Assert.Contains(Segundo, Cargado.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        Control.Eliminar(Segundo)
        Assert.False(Control.ValidarExistencia(Segundo))
        Assert.True(Control.ValidarExistencia(Primero))
    End Sub

End Class
