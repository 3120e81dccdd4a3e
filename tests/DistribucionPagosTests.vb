''' <summary>
''' Drives one payment-distribution record through insert, lookup, load, update and cancellation
''' against the shared database. Two headers share number 780001 and differ only by payment form, so
''' lookups by number return both, and the test picks the second one by its Id. The later steps
''' reuse that Id, so they depend on the inserts made earlier in the same run.
''' </summary>
<Collection("BaseDatos")>
Public Class DistribucionPagosTests

    <Fact>
    Public Sub RegistraModificaCargaYAnulaDistribuciones()
        Call New DistribucionPagos With {.Numero = 780001, .Tipo = "RC", .FechaHora = #5/20/2024 10:30:00 AM#, .FormaPago = "EF", .Valor = 500,
            .Devuelta = 20, .Terminal = "T1", .Zona = "Z1", .FechaCreacion = #5/20/2024#}.InsertarEncabezado()
        Call New DistribucionPagos With {.Numero = 780001, .Tipo = "RC", .FechaHora = #5/20/2024 10:30:00 AM#, .FormaPago = "CH", .Cheque = "0012",
            .Entidad = "B1", .FechaCobro = #5/25/2024#, .Valor = 300, .SaldoInicial = 150.5D, .Terminal = "T1", .FechaCreacion = #5/20/2024#}.InsertarEncabezado()
        Dim Distribucion As New DistribucionPagos
        ' Sorting by Id puts the rows in insert order, so the cash row comes before the cheque
        ' row.
        Dim Filas As DataRow() = Distribucion.ListarPorNumero("78000").Select("", "Id")
        Assert.Equal({"EF", "CH"}, Filas.Select(Function(Fila) CStr(Fila("Formapago"))))
        Dim Id As Integer = CInt(Filas(1)("Id"))
        ' ListarTodos is expected to put the newest row first.
        Assert.Equal(Id, CInt(Distribucion.ListarTodos().Rows(0)("Id")))

        Distribucion.CargarEncabezado(Id)
        Assert.Equal("0012", Distribucion.Cheque)
        Assert.Equal(#5/25/2024#, Distribucion.FechaCobro)
        Distribucion.Valor = 350
        Distribucion.ModificarEncabezado(Id)
        Dim Cargada As New DistribucionPagos
        Cargada.CargarEncabezado(Id)
        Assert.Equal(350D, Cargada.Valor)
        Assert.Equal("B1", Cargada.Entidad)
        Assert.Equal(150.5D, Cargada.SaldoInicial)
        Assert.Equal(#5/20/2024 10:30:00 AM#, Cargada.FechaHora)

        ' Eliminar does not delete the row: the record still exists and reloads with Anulado set
        ' to 1.
        Distribucion.Eliminar(Id)
        Assert.True(Distribucion.ValidarExistencia(Id))
        Cargada.CargarEncabezado(Id)
        Assert.Equal(1, Cargada.Anulado)
        Assert.False(Distribucion.ValidarExistencia(-1))
        Assert.Equal(0, Distribucion.ListarPorNumero("78009").Rows.Count)
    End Sub

End Class
