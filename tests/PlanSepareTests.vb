''' <summary>
''' Covers the layaway plan in three tables: the plan header, its item lines and its payment
''' installments. Each table follows the same cycle. Rows are inserted, loaded into an object and
''' partly changed, then saved by key. A fresh object is reloaded to check both the change and the
''' untouched fields. Rows are then deleted by number, or by queuing Ids with AgregarDetalleEliminar
''' before Eliminar. The Cuota helper writes installment rows directly, and EliminarLinea removes
''' installments by receipt within the plan number set on the object.
''' </summary>
<Collection("BaseDatos")>
Public Class PlanSepareTests

    ''' <summary>
    ''' Fecha is June 1, 2024 plus NumeroCuota months; the balance and the receipt come from the
    ''' caller.
    ''' </summary>
    Private Shared Sub Cuota(ByVal Numero As String, ByVal NumeroCuota As Integer, ByVal Valor As Decimal, ByVal Saldo As Decimal, ByVal Recibo As String)
        Call New CuotasPlanSepare With {.Numero = Numero, .NumeroCuota = NumeroCuota, .Valor = Valor, .Fecha = #6/1/2024#.AddMonths(NumeroCuota),
            .SaldoActual = Saldo, .ReciboCaja = Recibo}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaPlanesSepare()
        For Each Numero As String In {"PS71", "PS72"}
            Call New PlanSepare With {.Numero = Numero, .Fecha = #6/1/2024#, .Nit = "N79" & Numero, .Bodega = "B1", .Valor = 1000, .Iva = 190,
                .Total = 1190, .TotalAbonado = 0}.Insertar()
        Next
        Dim Plan As New PlanSepare
        Plan.CargarPlanSepare("PS71")
        ' Only TotalAbonado changes; Total and Nit are checked afterwards to show the rest of the
        ' row is kept.
        Plan.TotalAbonado = 400
        Plan.Modificar("PS71")
        Dim Cargado As New PlanSepare
        Cargado.CargarPlanSepare("PS71")
        Assert.Equal(400D, Cargado.TotalAbonado)
        Assert.Equal(1190D, Cargado.Total)
        Assert.Equal("N79PS71", Cargado.Nit)
        ' ListarPorCodigo matches a prefix of the number. ListarPorNombre finds PS72 from the
        ' fragment 79PS72 of its Nit N79PS72, while N80 matches nothing.
        Assert.Equal(2, Plan.ListarPorCodigo("PS7").Rows.Count)
        Assert.Equal("PS72", Plan.ListarPorNombre("79PS72").Rows(0)("Numero"))
        Assert.Equal(0, Plan.ListarPorNombre("N80").Rows.Count)

        Plan.Eliminar("PS71")
        Plan.Eliminar("PS72")
        Assert.False(Plan.ValidarExistencia("PS71"))
        Assert.Equal(0, Plan.ListarTodos().Select("Numero LIKE 'PS7%'").Length)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaLineasDelPlan()
        For Each Referencia As String In {"R1", "R2"}
            Call New DetallesPlanSepare With {.Numero = "PS73", .Referencia = Referencia, .Descripcion = "Camisa " & Referencia, .Cantidad = 2,
                .Valor = 50, .TarifaIva = 19}.InsertarDetalle()
        Next
        Dim Detalle As New DetallesPlanSepare
        Dim Lineas As DataTable = Detalle.CargarDetalles("PS73")
        ' Lines come back in insertion order, under the upper-case column names REFERENCIA and ID.
        Assert.Equal({"R1", "R2"}, Lineas.Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("REFERENCIA"))))
        Dim Id As Integer = CInt(Lineas.Rows(1)("ID"))
        Detalle.CargarDetalle(Id)
        Detalle.Cantidad = 3
        Detalle.Modificar(Id)
        Dim Cargado As New DetallesPlanSepare
        Cargado.CargarDetalle(Id)
        Assert.Equal(3D, Cargado.Cantidad)
        Assert.Equal("Camisa R2", Cargado.Descripcion)

        Detalle.AgregarDetalleEliminar(CInt(Lineas.Rows(0)("ID")))
        Detalle.AgregarDetalleEliminar(Id)
        Detalle.Eliminar()
        Assert.Equal(0, Detalle.CargarDetalles("PS73").Rows.Count)
        Assert.Equal(0, Detalle.DetallesEliminados.Count)
    End Sub

    <Fact>
    Public Sub RegistraModificaYEliminaCuotas()
        ' The balances follow a 1190 total less 300 per payment: 890 after the first payment, 590
        ' after the second.
        Cuota("PS74", 1, 300, 890, "RC71")
        Cuota("PS74", 2, 300, 590, "RC72")
        Dim Cuotas As New CuotasPlanSepare
        Dim Filas As DataTable = Cuotas.CargarDetalles("PS74")
        Assert.Equal({890D, 590D}, Filas.Rows.Cast(Of DataRow).Select(Function(Fila) CDec(Fila("SaldoActual"))))
        Dim Id As Integer = CInt(Filas.Rows(1)("Id"))
        Cuotas.CargarDetalle(Id)
        ' Raising the second payment to 350 leaves 890 - 350 = 540, so the balance is set by hand
        ' next to it. The receipt RC72 is not touched and must survive the update.
        Cuotas.Valor = 350
        Cuotas.SaldoActual = 540
        Cuotas.Modificar(Id)
        Dim Cargada As New CuotasPlanSepare
        Cargada.CargarDetalle(Id)
        Assert.Equal(350D, Cargada.Valor)
        Assert.Equal("RC72", Cargada.ReciboCaja)
        Assert.Equal(0, Cuotas.CargarDetalles("PS79").Rows.Count)

        ' The queue can be filled in any order; both rows go in the single Eliminar call.
        Cuotas.AgregarDetalleEliminar(Id)
        Cuotas.AgregarDetalleEliminar(CInt(Filas.Rows(0)("Id")))
        Cuotas.Eliminar()
        Assert.Equal(0, Cuotas.CargarDetalles("PS74").Rows.Count)
    End Sub

    <Fact>
    Public Sub EliminarLineaQuitaSoloLaCuotaDelRecibo()
        Cuota("PS75", 1, 300, 890, "RC73")
        Cuota("PS75", 2, 300, 590, "RC74")
        ' EliminarLinea and ValidarExistenciaLinea work within the plan given in Numero, so it is
        ' set before either call.
        Dim Cuotas As New CuotasPlanSepare With {.Numero = "PS75"}
        Assert.True(Cuotas.ValidarExistenciaLinea("RC74"))
        Cuotas.EliminarLinea("RC74")
        Assert.False(Cuotas.ValidarExistenciaLinea("RC74"))
        Assert.True(Cuotas.ValidarExistenciaLinea("RC73"))
        ' An unknown receipt deletes nothing and raises no error, leaving RC73 as the only
        ' installment.
        Cuotas.EliminarLinea("RC79")
        Assert.Equal({"RC73"}, Cuotas.CargarDetalles("PS75").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("ReciboCaja"))))
    End Sub

End Class
