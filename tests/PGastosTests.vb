''' <summary>
''' These tests cover programmed expenses and their nature-1 lines, all with the same Nit and
''' accounting account. Unlike the voiding headers in the other tests, Eliminar on a PGastos header
''' removes it, so existence turns false afterwards. Line deletion takes the month as an argument.
''' </summary>
<Collection("BaseDatos")>
Public Class PGastosTests

    Private Shared Sub Registrar(ByVal Numero As String)
        ' Vencimiento is 15 days after Fecha, and Factura is "FP" followed by the number.
        Call New PGastos With {.Numero = Numero, .Mes = "03", .Fecha = Today, .Vencimiento = Today.AddDays(15), .FechaCreacion = Now, .Nit = "NIT75",
            .Factura = "FP" & Numero, .Valor = 90, .CuentaContable = "513505", .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    Private Shared Sub Linea(ByVal Numero As String, ByVal Valor As Decimal)
        ' Each line is nature 1; the two lines below add up to 60 + 30 = 90, the same as the
        ' header value.
        Call New DetallesPGastos With {.Numero = Numero, .Valor = Valor, .Naturaleza = 1, .Nit = "NIT75", .Ccostos = "CC8", .Descripcion = "Aseo",
            .CuentaContable = "513505"}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYBorraGastosProgramadosConSusLineas()
        Registrar("PG81")
        Registrar("PG82")
        Linea("PG81", 60)
        Linea("PG81", 30)
        Dim Gasto As New PGastos
        Assert.True(Gasto.ValidarExistencia("PG82"))
        Assert.False(Gasto.ValidarExistencia("PG89"))

        Gasto.CargarEncabezado("PG81")
        Gasto.Valor = 95
        Gasto.ModificarEncabezado("PG81")
        Dim Cargado As New PGastos
        Cargado.CargarEncabezado("PG81")
        Assert.Equal(95D, Cargado.Valor)
        Assert.Equal("FPPG81", Cargado.Factura)
        Assert.Equal(2, Gasto.ListarPorNumero("PG8").Rows.Count)
        Assert.Equal(2, Gasto.ListarTodos().Select("Nit = 'NIT75'").Length)

        Dim Detalle As New DetallesPGastos
        Dim Lineas As DataTable = Detalle.CargarDetalles("PG81")
        Assert.Equal(2, Lineas.Rows.Count)
        ' Rows(0) is the 60 line; only its description changes, and its cost center stays CC8.
        Detalle.CargarDetalle(Lineas.Rows(0)("Id"))
        Detalle.Descripcion = "Aseo oficinas"
        Detalle.Modificar(Detalle.Id)
        Assert.Equal("Aseo oficinas", Detalle.CargarDetalles("PG81").Rows(0)("Descripcion"))
        Assert.Equal("CC8", Detalle.CargarDetalles("PG81").Rows(0)("Ccostos"))
        Detalle.AgregarDetalleEliminar(Lineas.Rows(1)("Id"))
        ' The month passed to Eliminar, "03", is the same Mes that the headers were registered
        ' with.
        Detalle.Eliminar("03")
        Assert.Equal(1, Detalle.CargarDetalles("PG81").Rows.Count)

        Gasto.Eliminar("PG82")
        Assert.False(Gasto.ValidarExistencia("PG82"))
    End Sub

End Class
