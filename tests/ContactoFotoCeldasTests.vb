''' <summary>
''' Tests photocell contact checks and their readings. Prueba inserts a check and returns the number
''' Insertar assigns, and readings are attached to that number. Header numbers are expected to grow
''' with each insert. Readings are loaded, changed and removed by Id, either one at a time with
''' Eliminar(Id) or in a batch queued with AgregarDetalleEliminar and applied by Eliminar().
''' </summary>
<Collection("BaseDatos")>
Public Class ContactoFotoCeldasTests

    Private Shared Function Prueba(ByVal Unidades As Decimal) As Integer
        Return New ContactoFotoCeldasBO With {.Fecha = #5/5/2025#, .Reviso = "Luis", .Aprobo = "CFC-Marta", .UnidadesTroqueladas = Unidades}.Insertar()
    End Function

    <Fact>
    Public Sub NumeraModificaBuscaYEliminaPruebasDeContacto()
        Dim Primera As Integer = Prueba(1500)
        Dim Segunda As Integer = Prueba(900)
        Assert.True(Segunda > Primera)
        Dim Contacto As New ContactoFotoCeldasBO
        Contacto.Cargar(Primera)
        Contacto.UnidadesTroqueladas = 1480
        Contacto.Modificar(Primera)

        Dim Cargada As New ContactoFotoCeldasBO
        Cargada.Cargar(Primera)
        Assert.Equal(Primera, Cargada.Consecutivo)
        Assert.Equal(1480D, Cargada.UnidadesTroqueladas)
        Assert.Equal("CFC-Marta", Cargada.Aprobo)
        ' The code search for one header number yields exactly one row, here the second check with
        ' its 900 units.
        Assert.Equal(900D, CDec(Contacto.ListarPorCodigo(Segunda).Rows.Cast(Of DataRow)().Single()("UnidadesTroqueladas")))
        Assert.Contains(Primera, Contacto.ListarTodos().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        ' Deleting one check leaves the other in place.
        Contacto.Eliminar(Segunda)
        Assert.False(Contacto.ValidarExistencia(Segunda))
        Assert.True(Contacto.ValidarExistencia(Primera))
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLecturasDeContacto()
        Dim Consecutivo As Integer = Prueba(300)
        For Each Lote As String In {"L-1", "L-2", "L-3"}
            Call New DetallesContactoFotoCeldasBO With {.Consecutivo = Consecutivo, .Fecha = #5/6/2025#, .Hora = #5/6/2025 8:00:00 AM#,
                .NumeroLote = Lote, .Nombre = "Ana", .A = 1.1D, .B = 2.2D, .C = 3.3D}.Insertar()
        Next
        Dim Detalle As New DetallesContactoFotoCeldasBO
        ' Ids(0) is expected to be the L-1 reading, as the load below checks.
        Dim Ids As Integer() = Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))).ToArray()
        Assert.Equal(3, Ids.Length)

        Detalle.Cargar(Ids(0))
        Assert.Equal("L-1", Detalle.NumeroLote)
        Detalle.C = 3.5D
        ' Modificar writes back the whole loaded reading, so B and the header number come through
        ' a change to C unchanged.
        Detalle.Modificar(Ids(0))
        Dim Cargado As New DetallesContactoFotoCeldasBO
        Cargado.Cargar(Ids(0))
        Assert.Equal(3.5D, Cargado.C)
        Assert.Equal(2.2D, Cargado.B)
        Assert.Equal(Consecutivo, Cargado.Consecutivo)
        ' Without an argument the listing works from the loaded reading's own state and must
        ' include that reading.
        Assert.Contains(Ids(0), Cargado.ListarPorCodigo().Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Id"))))
        Assert.True(Cargado.ListarTodos().Rows.Count >= 3)

        ' Ids(1) is deleted at once, and Ids(2) is queued and removed by the argument-less
        ' Eliminar, leaving only L-1.
        Detalle.Eliminar(Ids(1))
        Detalle.AgregarDetalleEliminar(Ids(2))
        Detalle.Eliminar()
        Assert.False(Detalle.ValidarExistencia(Ids(2)))
        Assert.Equal("L-1", Detalle.CargarDetalles(Consecutivo).Rows.Cast(Of DataRow)().Single()("NumeroLote"))
    End Sub

End Class
