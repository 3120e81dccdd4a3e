''' <summary>
''' Covers satisfaction surveys and their question lines. Insertar returns the new consecutive,
''' which keys the header and ties each line to it. Inserting the same object twice, with only
''' Cliente changed, gives two surveys. Each line's Id is read as the last row of ListarTodos right
''' after its insert; the lines are then loaded, changed and removed through the deletion queue.
''' </summary>
<Collection("BaseDatos")>
Public Class EncuestaSatisfaccionClientesTests

    <Fact>
    Public Sub RegistraModificaYEliminaEncuestasConSusPreguntas()
        Dim Encuesta As New EncuestaSatisfaccionClientesBO With {.Fecha = New Date(2024, 5, 6), .Cliente = "ESC1", .Observaciones = "Primera", .Reviso = "Calidad"}
        Dim Primera As Integer = Encuesta.Insertar()
        Encuesta.Cliente = "ESC2"
        Dim Segunda As Integer = Encuesta.Insertar()

        Dim Cargada As New EncuestaSatisfaccionClientesBO
        Cargada.Cargar(Segunda)
        Assert.Equal("ESC2", Cargada.Cliente)
        Cargada.Aprobo = "Gerencia"
        ' Writes Aprobo; reloading into the first object shows that Fecha is kept as inserted.
        Cargada.Modificar(Segunda)
        Encuesta.Cargar(Segunda)
        Assert.Equal("Gerencia", Encuesta.Aprobo)
        Assert.Equal(New Date(2024, 5, 6), Encuesta.Fecha)
        Assert.Equal(Primera, CInt(Encuesta.ListarPorCodigo(Primera.ToString()).Rows(0)("Consecutivo")))
        ' Counts only clients starting with ESC, so other surveys in the table don't affect the
        ' result; exactly two are expected.
        Assert.Equal(2, Encuesta.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(Fila) CStr(Fila("Cliente")).StartsWith("ESC")))

        Dim Ids As New List(Of Integer)
        For Each Pregunta As String In {"Atencion", "Calidad", "Precio"}
            Dim Detalle As New DetallesEncuestaSatisfaccionClientesBO With {.Consecutivo = Primera, .Preguntas = Pregunta, .Cuatro = 1}
            Detalle.Insertar()
            ' Assumes ListarTodos lists the newest line last.
            Ids.Add(CInt(Detalle.ListarTodos().Rows.Cast(Of DataRow)().Last()("Id")))
        Next
        Dim Linea As New DetallesEncuestaSatisfaccionClientesBO
        Linea.Cargar(Ids(1))
        Assert.Equal("Calidad", Linea.Preguntas)
        Linea.Cuatro = 0
        Linea.Cinco = 1
        Linea.Modificar(Ids(1))
        ' ListarPorCodigo matches the Id property's digits at the start.
        Assert.Equal(1, CInt(Linea.ListarPorCodigo().Rows(0)("Cinco")))

        ' Eliminar takes away the queued lines only, and empties the queue.
        Linea.AgregarDetalleEliminar(Ids(0))
        Linea.AgregarDetalleEliminar(Ids(2))
        Linea.Eliminar()
        Assert.Equal(0, Linea.DetallesEliminados.Count)
        Assert.False(Linea.ValidarExistencia(Ids(0)))
        Assert.True(Linea.ValidarExistencia(Ids(1)))
        Linea.AgregarDetalleEliminar(Ids(1))
        ' Removes the remaining line before the headers are deleted.
        Linea.Eliminar()

        Encuesta.Eliminar(Primera)
        Encuesta.Eliminar(Segunda)
        ' Here Eliminar removes the survey outright.
        Assert.False(Encuesta.ValidarExistencia(Primera))
        Assert.Equal(0, Encuesta.ListarPorCodigo(Segunda.ToString()).Rows.Count)
    End Sub

End Class
