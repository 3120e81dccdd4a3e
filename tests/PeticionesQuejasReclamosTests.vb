''' <summary>
''' These tests cover petitions, complaints and claims, keyed by the consecutive number that
''' Insertar returns, and their contact lines, which point to it through Consecutivo. The test
''' builds two headers from one object, adds lines to each, edits one header and one line, and then
''' deletes the lines before their headers. The lines of a header are expected to come back in
''' insert order.
''' </summary>
<Collection("BaseDatos")>
Public Class PeticionesQuejasReclamosTests

    Private Shared Function Linea(ByVal Peticion As Integer, ByVal Nombre As String) As DetallesPeticionesQuejasReclamosBO
        Dim Detalle As New DetallesPeticionesQuejasReclamosBO With {.Consecutivo = Peticion, .FuentePQR = "Telefono", .Cargo = "Comprador", .Nombre = Nombre}
        Detalle.Insertar()
        Return Detalle
    End Function

    <Fact>
    Public Sub RegistraModificaYEliminaPeticionesConSusLineas()
        Dim Peticion As New PeticionesQuejasReclamosBO With {.Fecha = New Date(2024, 4, 2), .Calificacion = "Queja", .MedioRealizoSolicitud = "Correo",
            .Cliente = "PQR1", .DescripcionCaso = "Entrega tardia", .FechaSolucion = New Date(2024, 4, 9), .Responsable = "Ventas"}
        Dim Primera As Integer = Peticion.Insertar()
        Peticion.Cliente = "PQR2"
        ' Reusing the object with a new client gives a second, separate consecutive number.
        Dim Segunda As Integer = Peticion.Insertar()
        Assert.NotEqual(Primera, Segunda)
        Linea(Primera, "Ana")
        Linea(Primera, "Luis")
        Linea(Segunda, "Eva")

        Dim Cargada As New PeticionesQuejasReclamosBO
        Cargada.Cargar(Primera)
        Assert.Equal("PQR1", Cargada.Cliente)
        Cargada.RepuestaySolucion = "Reposicion"
        Cargada.Aprobo = "Gerencia"
        ' Only the response and approver change; the reload below checks that FechaSolucion keeps
        ' its inserted value.
        Cargada.Modificar(Primera)
        Peticion.Cargar(Primera)
        Assert.Equal("Reposicion", Peticion.RepuestaySolucion)
        Assert.Equal(New Date(2024, 4, 9), Peticion.FechaSolucion)
        Assert.Equal(Segunda, CInt(Peticion.ListarPorCodigo(Segunda.ToString()).Rows(0)("Consecutivo")))

        ' The lines of each header, in the order they were added.
        Dim Detalle As New DetallesPeticionesQuejasReclamosBO
        Dim Lineas As DataTable = Detalle.CargarDetalles(Primera)
        Assert.Equal({"Ana", "Luis"}, Lineas.Rows.Cast(Of DataRow)().Select(Function(Fila) CStr(Fila("Nombre"))))
        ' Rows(1) is the "Luis" line, because the lines come back in insert order.
        Dim Id As Integer = CInt(Lineas.Rows(1)("Id"))
        Detalle.Cargar(Id)
        Detalle.Cargo = "Jefe de compras"
        Detalle.Modificar(Id)
        ' ListarPorCodigo takes the id as text and returns the edited line.
        Assert.Equal("Jefe de compras", Detalle.ListarPorCodigo(Id.ToString()).Rows(0)("Cargo"))

        ' Only the lines of these two headers are deleted, leaving any other rows in the shared
        ' table alone, and this happens before the headers themselves are deleted.
        For Each Fila As DataRow In Detalle.ListarTodos().Rows
            If {Primera, Segunda}.Contains(CInt(Fila("Consecutivo"))) Then Detalle.Eliminar(CInt(Fila("Id")))
        Next
        Peticion.Eliminar(Primera)
        Peticion.Eliminar(Segunda)
        Assert.False(Peticion.ValidarExistencia(Segunda))
        Assert.False(Detalle.ValidarExistencia(Id))
        ' With its lines deleted, the first header lists no lines.
        Assert.Equal(0, Detalle.CargarDetalles(Primera).Rows.Count)
    End Sub

End Class
