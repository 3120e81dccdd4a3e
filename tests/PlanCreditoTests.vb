''' <summary>
''' Exercises the credit-plan header and installment classes against the shared database. Headers
''' are inserted, loaded, modified, searched and deleted. Installment rows are added through the
''' Cuotas helper, then loaded back, paid and deleted through a queue. Each test uses its own plan
''' numbers (PC71 to PC75), so rows from the other tests don't change its counts. The installment
''' asserts depend on the balances and dates that Cuotas derives from the installment number.
''' </summary>
<Collection("BaseDatos")>
Public Class PlanCreditoTests

    ''' <summary>
    ''' Inserts Cantidad installments of 250 each. SaldoAnterior falls by 250 per installment from
    ''' 1000, so installment 1 has 1000, 2 has 750 and 3 has 500. Fecha is June 1, 2024 plus that
    ''' many months, so installment 2 is due August 1, 2024.
    ''' </summary>
    Private Shared Sub Cuotas(ByVal Numero As String, ByVal Cantidad As Integer)
        For Cuota As Integer = 1 To Cantidad
            Call New DetallesPlanCredito With {.Numero = Numero, .NumeroCuota = Cuota, .Valor = 250, .Fecha = #6/1/2024#.AddMonths(Cuota),
                .SaldoAnterior = 1000 - 250 * (Cuota - 1)}.InsertarDetalle()
        Next
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaPlanesCredito()
        For Each Numero As String In {"PC71", "PC72"}
            Call New PlanCredito With {.Numero = Numero, .Fecha = #6/1/2024#, .Factura = "F" & Numero, .Valor = 1200, .Nit = "N80" & Numero,
                .FormaPago = "CR", .Meses = 4, .Dias = 30, .NumeroCuotas = 4, .CuotaInicial = 200, .Interes = 2.5D, .InteresMora = 3,
                .ConfiguracionCredito = "K1"}.Insertar()
        Next
        Dim Plan As New PlanCredito
        Plan.CargarEncabezado("PC71")
        ' Only the installment count and the months change; the asserts below check that Interes
        ' and Factura survive the update.
        Plan.NumeroCuotas = 6
        Plan.Meses = 6
        Plan.Modificar("PC71")
        Dim Cargado As New PlanCredito
        Cargado.CargarEncabezado("PC71")
        Assert.Equal(6, Cargado.NumeroCuotas)
        Assert.Equal(2.5D, Cargado.Interes)
        Assert.Equal("FPC71", Cargado.Factura)
        ' Loading by invoice refills the same object with PC72, whose Meses still reads 4 because
        ' only PC71 was modified.
        Cargado.CargarEncabezadoFactura("FPC72")
        Assert.Equal("PC72", Cargado.Numero)
        Assert.Equal(4D, Cargado.Meses)

        ' Number and Nit searches match on a prefix and return both plans. The invoice search
        ' needs the whole value: FPC72 finds one plan and FPC7 finds none.
        Assert.Equal(2, Plan.ListarPorNumero("PC7").Rows.Count)
        Assert.Equal(2, Plan.ListarPorNit("N80PC").Rows.Count)
        Assert.Equal("PC72", Plan.ListarPorFactura("FPC72").Rows(0)("Numero"))
        Assert.Equal(0, Plan.ListarPorFactura("FPC7").Rows.Count)

        Plan.Eliminar("PC71")
        Plan.Eliminar("PC72")
        Assert.False(Plan.ValidarExistencia("PC72"))
        Assert.Equal(0, Plan.ListarTodos().Select("Numero LIKE 'PC7%'").Length)
    End Sub

    <Fact>
    Public Sub RegistraCargaYEliminaCuotas()
        Cuotas("PC73", 2)
        Dim Detalle As New DetallesPlanCredito
        Dim Filas As DataTable = Detalle.CargarDetalles("PC73")
        ' Rows come back in installment order, so the balances read 1000 and then 750.
        Assert.Equal({1000D, 750D}, Filas.Rows.Cast(Of DataRow).Select(Function(Fila) CDec(Fila("SaldoAnterior"))))
        ' Rows(1) is installment 2, due two months after June 1.
        Dim Id As Integer = CInt(Filas.Rows(1)("Id"))
        Detalle.CargarDetalle(Id)
        Assert.Equal(2, Detalle.NumeroCuota)
        Assert.Equal(#8/1/2024#, Detalle.Fecha)
        Assert.Equal(0, Detalle.CargarDetalles("PC79").Rows.Count)

        ' Each Id is queued; Eliminar deletes the whole queue in one call and then empties it,
        ' which the last assert checks.
        For Each Fila As DataRow In Filas.Rows
            Detalle.AgregarDetalleEliminar(CInt(Fila("Id")))
        Next
        Detalle.Eliminar()
        Assert.Equal(0, Detalle.CargarDetalles("PC73").Rows.Count)
        Assert.Equal(0, Detalle.DetallesEliminados.Count)
    End Sub

    <Fact>
    Public Sub UnPagoSeRegistraEnLaCuotaDeEseCreditoSinTocarSuValor()
        Cuotas("PC74", 3)
        Cuotas("PC75", 3)
        Dim Detalle As New DetallesPlanCredito
        ' Besides returning the matching row, this call loads the installment into Detalle, which
        ' is why SaldoAnterior reads 750 right after.
        Assert.Equal(1, Detalle.CargarDetallesPorNumeroCuota(2, "PC74").Rows.Count)
        Assert.Equal(750D, Detalle.SaldoAnterior)
        Detalle.ValorPagado = 260
        Detalle.Interes = 10
        Detalle.Anticipo = 0
        Detalle.ReciboCaja = "RC75"
        ' Setting Valor to 999 shows that Modificar writes the payment fields but leaves the
        ' installment value at 250.
        Detalle.Valor = 999
        Detalle.Modificar(2, "PC74")

        Dim Pagada As New DetallesPlanCredito
        Pagada.CargarDetallesPorNumeroCuota(2, "PC74")
        Assert.Equal(260D, Pagada.ValorPagado)
        Assert.Equal("RC75", Pagada.ReciboCaja)
        Assert.Equal(250D, Pagada.Valor)
        ' Installment 2 of PC75 has the same number but belongs to another plan, so it must stay
        ' unpaid.
        Pagada.CargarDetallesPorNumeroCuota(2, "PC75")
        Assert.Equal(0D, Pagada.ValorPagado)
        Assert.Null(Pagada.ReciboCaja)
        Assert.Equal(0, Detalle.CargarDetallesPorNumeroCuota(4, "PC74").Rows.Count)
    End Sub

End Class
