' The tax rate catalogues: ICA, IVA and withholding at source.
<Collection("BaseDatos")>
Public Class TarifasTests

    <Fact>
    Public Sub TarifasIca()
        Dim Tarifa As New TarifasIca With {.Codigo = "IMI1", .Nombre = "ICA IM comercial", .Porcentaje = 0.97D}
        Tarifa.Insertar()
        Call New TarifasIca With {.Codigo = "IMI2", .Nombre = "ICA IM industrial", .Porcentaje = 0.7D}.Insertar()
        Tarifa.Porcentaje = 1.1D
        ' Tarifa still holds its name, so Modificar writes the name back unchanged while the new
        ' percentage replaces 0.97.
        Tarifa.Modificar("IMI1")
        Dim Cargada As New TarifasIca
        Cargada.CargarTarifaIca("IMI1")
        Assert.Equal(1.1D, Cargada.Porcentaje)
        Assert.Equal("ICA IM comercial", Cargada.Nombre)
        ' "ICA IM i" fits only the industrial rate's name, so row 0 is IMI2; the shorter "ICA IM"
        ' below fits both rates.
        Assert.Equal("IMI2", Tarifa.ListarPorLetra("ICA IM i").Rows(0)("CODIGO"))
        Assert.Equal(2, Tarifa.ListarPorNombre("ICA IM").Rows.Count)
        Tarifa.Eliminar("IMI1")
        Tarifa.Eliminar("IMI2")
        Assert.False(Tarifa.ValidarExistencia("IMI1"))
        Assert.Equal(0, Tarifa.ListarPorCodigo("IMI").Rows.Count)
    End Sub

    <Fact>
    Public Sub TarifasIva()
        Dim Tarifa As New TarifasIva With {.Codigo = "IMV19", .Porcentaje = 19D, .CuentaCompras = "240810", .DetalleCompras = "IVA compras",
            .CuentaVentas = "240805", .DetalleVentas = "IVA ventas", .DevolucionVentas = "240815", .DevolucionCompras = "240820"}
        Tarifa.Insertar()
        ' IMV5 is inserted with only a code and a percentage, and its accounts stay unset.
        Call New TarifasIva With {.Codigo = "IMV5", .Porcentaje = 5D}.Insertar()
        Tarifa.Porcentaje = 16D
        ' DetalleDevVentas was not set when IMV19 was inserted; Modificar must write it while
        ' keeping the DevolucionCompras value from the insert.
        Tarifa.DetalleDevVentas = "IVA devoluciones"
        Tarifa.Modificar("IMV19")
        Dim Cargada As New TarifasIva
        Cargada.CargarTarifaIva("IMV19")
        Assert.Equal(16D, Cargada.Porcentaje)
        Assert.Equal("IVA devoluciones", Cargada.DetalleDevVentas)
        Assert.Equal("240820", Cargada.DevolucionCompras)
        Assert.Equal(2, Tarifa.ListarPorCodigo("IMV").Rows.Count)
        ' The check is "at least two" because the catalogue may hold rates other than this test's.
        Assert.True(Tarifa.ListarTodos().Rows.Count >= 2)
        Tarifa.Eliminar("IMV19")
        Tarifa.Eliminar("IMV5")
        Assert.False(Tarifa.ValidarExistencia("IMV5"))
        Assert.Equal(0, Tarifa.ListarPorCodigo("IMV").Rows.Count)
    End Sub

    <Fact>
    Public Sub RetencionesEnLaFuenteGuardanCadaValorEnSuColumna()
        Dim Tarifa As New TarifasRetencionesFuente With {.Codigo = "IMR1", .Porcentaje = 2.5D, .Base = 1000000D, .CuentaCompras = "236540",
            .DetalleCompras = "Compras", .CuentaVentas = "135515", .AnticipoIva = "50", .RetencionIva = "15", .CuentaAutoRetencionReteFuente = "236575"}
        Tarifa.Insertar()
        ' IMR2 has a Base of zero and no accounts, and it only needs to exist for the listing
        ' below.
        Call New TarifasRetencionesFuente With {.Codigo = "IMR2", .Porcentaje = 4D, .Base = 0D}.Insertar()
        Dim Cargada As New TarifasRetencionesFuente
        Cargada.CargarTarifaRetencionFuente("IMR1")
        ' AnticipoIva and RetencionIva are strings, so CDec compares them as numbers.
        Assert.Equal(50D, CDec(Cargada.AnticipoIva))
        Assert.Equal(15D, CDec(Cargada.RetencionIva))
        ' This account is never assigned before the insert, so it loads back as Nothing.
        Assert.Null(Cargada.CuentaAutoReteIvaSimplificado)

        ' Changing the rate keeps the code: the row is still found under IMR1.
        Cargada.Porcentaje = 3.5D
        Cargada.RetencionIva = "10"
        Cargada.Modificar("IMR1")
        Dim Releida As New TarifasRetencionesFuente
        Releida.CargarTarifaRetencionFuente("IMR1")
        Assert.Equal("IMR1", Releida.Codigo)
        Assert.Equal(3.5D, Releida.Porcentaje)
        ' Base, AnticipoIva and the self-withholding account were not changed before Modificar and
        ' must keep their inserted values, which shows each value landed in its own column.
        Assert.Equal(1000000D, Releida.Base)
        Assert.Equal(10D, CDec(Releida.RetencionIva))
        Assert.Equal(50D, CDec(Releida.AnticipoIva))
        Assert.Equal("236575", Releida.CuentaAutoRetencionReteFuente)

        ' ListarPorCodigo names the code column Retencion, and row 1 is IMR2, after IMR1.
        Assert.Equal("IMR2", Tarifa.ListarPorCodigo("IMR").Rows(1)("Retencion"))
        Tarifa.Eliminar("IMR1")
        Tarifa.Eliminar("IMR2")
        Assert.False(Tarifa.ValidarExistencia("IMR1"))
        Assert.Equal(0, Tarifa.ListarPorCodigo("IMR").Rows.Count)
    End Sub

End Class
