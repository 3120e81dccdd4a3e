''' <summary>
''' Checks CostoMercancia rows keyed by Id, Bodega and Orden. ValidarExistencia both answers whether
''' a key exists and loads that row into the instance, and Modificar rewrites the row of the given
''' key only. The second insert reuses the instance with a new Orden, so the two rows share Id and
''' Bodega.
''' </summary>
<Collection("BaseDatos")>
Public Class CostoMercanciaTests

    <Fact>
    Public Sub RegistraValidaYModificaCostosDeMercancia()
        Dim Costo As New CostoMercancia With {.Id = "CM-1", .Bodega = "BM", .Orden = 1, .Mes = "202405", .Referencia = "RM-1",
            .Cantidad = 6D, .Valor = 60000D, .CostoMercancia = 9500D, .UltimoCosto = 9800D, .Fecha = #5/3/2024#}
        Costo.Insertar()
        Costo.Orden = 2
        Costo.Cantidad = 4D
        Costo.Insertar()

        Dim Cargado As New CostoMercancia
        Assert.True(Cargado.ValidarExistencia("CM-1", "BM", "2"))
        ' These values come from the Orden 2 row just validated: Cantidad is 4, and the other
        ' fields are carried over from the first insert.
        Assert.Equal(4D, Cargado.Cantidad)
        Assert.Equal(9500D, Cargado.CostoMercancia)
        Assert.Equal("RM-1", Cargado.Referencia)
        Assert.False(Cargado.ValidarExistencia("CM-1", "BM", "3"))

        Cargado.UltimoCosto = 10100D
        Cargado.Modificar("CM-1", "BM", "2")
        Dim Leido As New CostoMercancia
        Assert.True(Leido.ValidarExistencia("CM-1", "BM", "2"))
        Assert.Equal(10100D, Leido.UltimoCosto)
        Assert.Equal(60000D, Leido.Valor)
        Assert.Equal(#5/3/2024#, Leido.Fecha)
        ' Validating Orden 1 reloads that row, whose UltimoCosto is still 9800, which shows the
        ' update touched only Orden 2.
        Assert.True(Leido.ValidarExistencia("CM-1", "BM", "1"))
        Assert.Equal(6D, Leido.Cantidad)
        Assert.Equal(9800D, Leido.UltimoCosto)
    End Sub

End Class
