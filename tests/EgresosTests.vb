''' <summary>
''' Exercises payment vouchers and their lines against the shared database. Headers are inserted
''' through Registrar and lines through Linea, which returns the Id of the line just added so later
''' steps can load, change or queue it. The second test ties a voucher's lines to a payable invoice
''' and checks how deleting queued lines changes that invoice's debits.
''' </summary>
<Collection("BaseDatos")>
Public Class EgresosTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        Call New Egresos With {.Numero = Numero, .Mes = "03", .Fecha = Today, .FechaCobro = Today, .FechaCreacion = Now, .Nit = Nit, .Banco = "B1",
            .Cheque = "CH" & Numero, .FormaPago = 2, .Valor = 500, .Elaboro = "ana", .Autorizo = "luis", .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    Private Shared Function Linea(ByVal Numero As String, ByVal Factura As String, ByVal Valor As Decimal, ByVal Naturaleza As Integer) As Integer
        Dim Detalle As New DetallesEgresos With {.Numero = Numero, .Factura = Factura, .Valor = Valor, .Naturaleza = Naturaleza, .Nit = "NIT72",
            .Descripcion = "Pago", .CuentaContable = "220505", .Ccostos = "CC8", .Cantidad = 1}
        Detalle.InsertarDetalle()
        Dim Lineas As DataTable = Detalle.CargarDetalles(Numero)
        ' Takes the last row as the new line, so this relies on CargarDetalles returning lines in
        ' insert order.
        Return Lineas.Rows(Lineas.Rows.Count - 1)("Id")
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaEgresosConSusLineas()
        Registrar("EG81", "NIT71")
        Registrar("EG82", "NIT71")
        Dim Id As Integer = Linea("EG81", "FX1", 300, 1)
        Linea("EG81", "FX2", 200, 1)
        Dim Egreso As New Egresos
        Assert.True(Egreso.ValidarExistencia("EG82"))
        Assert.False(Egreso.ValidarExistencia("EG89"))

        Egreso.CargarEncabezado("EG81")
        Egreso.Reviso = "marta"
        ' Only Reviso was changed; the reload below checks that ModificarEncabezado keeps Elaboro
        ' and Cheque as they were loaded.
        Egreso.ModificarEncabezado("EG81")
        Dim Cargado As New Egresos
        Cargado.CargarEncabezado("EG81")
        Assert.Equal("marta", Cargado.Reviso)
        Assert.Equal("ana", Cargado.Elaboro)
        Assert.Equal("CHEG81", Cargado.Cheque)

        ' The text EG8 finds both EG81 and EG82.
        Assert.Equal(2, Egreso.ListarPorNumero("EG8").Rows.Count)
        Assert.Equal(2, Egreso.ListarPorNit("NIT71").Rows.Count)
        Assert.Equal(2, Egreso.ListarTodos().Select("Nit = 'NIT71'").Length)
        Egreso.Eliminar("EG82")
        Cargado.CargarEncabezado("EG82")
        ' Eliminar leaves the voucher in place and flags it as cancelled.
        Assert.True(Cargado.Anulado)

        Dim Detalle As New DetallesEgresos
        Assert.Equal(2, Detalle.CargarDetalles("EG81").Rows.Count)
        Detalle.CargarDetalle(Id)
        Detalle.Valor = 350
        Detalle.Modificar(Id)
        Dim Leida As New DetallesEgresos
        Leida.CargarDetalle(Id)
        Assert.Equal(350D, Leida.Valor)
        Assert.Equal("FX1", Leida.Factura)
    End Sub

    <Fact>
    Public Sub BorrarLineasDePagoDescuentaSuValorDeLosDebitosDeLaFactura()
        CuentasxPagarTests.Registrar("EF81", "NIT72", 1000)
        Dim Cuenta As CuentasxPagar = CuentasxPagarTests.Cargar("EF81", "NIT72")
        Cuenta.Debitos = 500
        Cuenta.ModificarEncabezado("EF81", "03", "NIT72")
        Registrar("EG93", "NIT72")
        Dim Detalle As New DetallesEgresos
        Detalle.AgregarDetalleEliminar(Linea("EG93", "EF81", 120, 1))
        Detalle.AgregarDetalleEliminar(Linea("EG93", "EF81", 40, 2))
        Detalle.AgregarDetalleEliminar(Linea("EG93", "", 60, 1))
        Linea("EG93", "EF81", 10, 1)

        ' Of the three queued lines, only the first (nature 1, against invoice EF81) lowers the
        ' debits: 500 - 120 = 380. The nature-2 line and the line with no invoice are deleted
        ' without touching the debits. The unqueued line of 10 is the one row that stays.
        Detalle.Eliminar("03")

        Assert.Equal(380D, CuentasxPagarTests.Cargar("EF81", "NIT72").Debitos)
        Assert.Equal(1, Detalle.CargarDetalles("EG93").Rows.Count)
    End Sub

End Class
