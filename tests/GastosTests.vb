''' <summary>
''' Tests the Gastos expense class and its DetallesGastos lines, including what deleting nature-1
''' lines does to the payable the expense belongs to. Registrar inserts headers with month 03, value
''' 350 and dates taken from today. Linea inserts a line and returns its Id, read from the last row
''' loaded for that number.
''' </summary>
<Collection("BaseDatos")>
Public Class GastosTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        Call New Gastos With {.Numero = Numero, .Mes = "03", .Fecha = Today, .Vencimiento = Today.AddDays(30), .FechaCreacion = Now, .Nit = Nit,
            .Factura = "FG" & Numero, .Valor = 350, .CuentaContable = "513505", .ClaveUsuario = "ana", .Documento = "D" & Numero}.InsertarEncabezado()
    End Sub

    Private Shared Function Linea(ByVal Numero As String, ByVal Valor As Decimal, ByVal Naturaleza As Integer) As Integer
        Dim Detalle As New DetallesGastos With {.Numero = Numero, .Valor = Valor, .Naturaleza = Naturaleza, .Nit = "NIT74", .Ccostos = "CC8",
            .Descripcion = "Servicios", .CuentaContable = "513505"}
        Detalle.InsertarDetalle()
        Dim Lineas As DataTable = Detalle.CargarDetalles(Numero)
        ' The Id is taken from the last row CargarDetalles returns, which is expected to be the
        ' line just inserted.
        Return Lineas.Rows(Lineas.Rows.Count - 1)("Id")
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaGastosConSusLineas()
        Registrar("GA81", "NIT73")
        Registrar("GA82", "NIT73")
        Dim Id As Integer = Linea("GA81", 200, 1)
        Linea("GA81", 150, 2)
        Dim Gasto As New Gastos
        Assert.True(Gasto.ValidarExistencia("GA82"))
        Assert.False(Gasto.ValidarExistencia("GA89"))

        Gasto.CargarEncabezado("GA81")
        Gasto.Valor = 400
        Gasto.ModificarEncabezado("GA81")
        Dim Cargado As New Gastos
        Cargado.CargarEncabezado("GA81")
        Assert.Equal(400D, Cargado.Valor)
        Assert.Equal("FGGA81", Cargado.Factura)

        Assert.Equal(2, Gasto.ListarPorNumero("GA8").Rows.Count)
        Assert.Equal(2, Gasto.ListarPorNit("NIT73").Rows.Count)
        Assert.Equal(2, Gasto.ListarTodos().Select("Nit = 'NIT73'").Length)
        Gasto.Eliminar("GA82")
        Cargado.CargarEncabezado("GA82")
        ' Eliminar is expected to keep the header and set Anulado to 1.
        Assert.Equal(1, Cargado.Anulado)

        ' The Ccostos of CC9 set here is expected on the modified row below, even after
        ' CargarDetalle.
        Dim Detalle As New DetallesGastos With {.Ccostos = "CC9", .Nit = "NIT73"}
        Assert.Equal(2, Detalle.CargarDetalles("GA81").Rows.Count)
        Detalle.CargarDetalle(Id)
        Detalle.Valor = 220
        Detalle.Modificar(Id)
        Dim Fila As DataRow = Detalle.CargarDetalles("GA81").Rows(0)
        Assert.Equal(220D, CDec(Fila("Valor")))
        Assert.Equal("CC9", Fila("Ccostos"))
    End Sub

    <Fact>
    Public Sub BorrarLineasDeNaturalezaUnoDescuentaSuValorDeLaCuentaPorPagarDelGasto()
        ' A payable of 1000 for NIT74, tied to expense GA93.
        CuentasxPagarTests.Registrar("GP81", "NIT74", 1000, "GA93")
        Registrar("GA93", "NIT74")
        Dim Detalle As New DetallesGastos
        ' Only the 250 line of nature 1 and the 100 line of nature 2 are queued. The 30 line
        ' stays.
        Detalle.AgregarDetalleEliminar(Linea("GA93", 250, 1))
        Detalle.AgregarDetalleEliminar(Linea("GA93", 100, 2))
        Linea("GA93", 30, 1)

        Using Cajas As New Dialogos
            Detalle.Eliminar("03")
            Assert.Equal(1, Cajas.Cerrados)
        End Using

        ' Only the nature-1 value leaves the payable, so 1000 less 250 gives 750. The nature-2
        ' line is deleted without changing it.
        Assert.Equal(750D, CuentasxPagarTests.Cargar("GP81", "NIT74").Valor)
        Assert.Equal(1, Detalle.CargarDetalles("GA93").Rows.Count)
    End Sub

End Class
