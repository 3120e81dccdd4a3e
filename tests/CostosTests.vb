''' <summary>
''' Checks Costos. Two cost rows for bodega BC are inserted, their IDs are read from ListarTodos,
''' and the first is loaded by number, modified and reloaded before both rows are deleted.
''' ValidarExistencia, Modificar and Eliminar take the ID as a string, while CargarCosto takes it as
''' an integer.
''' </summary>
<Collection("BaseDatos")>
Public Class CostosTests

    <Fact>
    Public Sub RegistraModificaCargaYEliminaCostos()
        Dim Costo As New Costos With {.Bodega = "BC", .Referencia = "CO-1", .Cantidad = 10D, .Costo = 1200D, .CostoPonderado = 1150D, .Fecha = #5/2/2024#}
        Costo.Insertar()
        Costo.Referencia = "CO-2"
        Costo.Costo = 800D
        Costo.Insertar()
        ' Equals compares the boxed column value with the string, so rows whose BODEGA holds
        ' another value or a database null are dropped. The list must hold CO-1 and then CO-2, in
        ' that order.
        Dim Filas = Costo.ListarTodos().Rows.Cast(Of DataRow)().Where(Function(Fila) Fila("BODEGA").Equals("BC")).ToList()
        Assert.Equal(New Object() {"CO-1", "CO-2"}, Filas.Select(Function(Fila) Fila("REFERENCIA")).ToArray())
        Dim Primero As Integer = CInt(Filas(0)("ID")), Segundo As Integer = CInt(Filas(1)("ID"))
        Assert.True(Segundo > Primero)
        Assert.True(Costo.ValidarExistencia(CStr(Segundo)))

        Dim Cargado As New Costos
        Cargado.CargarCosto(Primero)
        Assert.Equal(Primero, Cargado.Id)
        Assert.Equal(1200D, Cargado.Costo)
        Cargado.Cantidad = 4D
        Cargado.CostoPonderado = 1180.5D
        Cargado.Modificar(CStr(Primero))
        Dim Leido As New Costos
        Leido.CargarCosto(Primero)
        Assert.Equal("CO-1", Leido.Referencia)
        Assert.Equal(4D, Leido.Cantidad)
        Assert.Equal(1180.5D, Leido.CostoPonderado)
        ' Fecha and Referencia were not edited, so they must survive the Modificar unchanged.
        Assert.Equal(#5/2/2024#, Leido.Fecha)

        Costo.Eliminar(CStr(Primero))
        Costo.Eliminar(CStr(Segundo))
        Assert.False(Costo.ValidarExistencia(CStr(Primero)))
        ' An ID assumed never to have been issued must also report as absent.
        Assert.False(Costo.ValidarExistencia("999999"))
    End Sub

End Class
