''' <summary>
''' Tests Cotizaciones headers and DetallesCotizaciones lines against the database. Nueva fills in a
''' header for month 203006, inserts it and returns the same instance, so its fields can be edited
''' and written back. Eliminar anuls a header rather than removing it. For that reason each test
''' deletes its rows with raw SQL through Ventas.Ejecutar in a Finally block, which runs whether or
''' not an assert fails.
''' </summary>
<Collection("BaseDatos")>
Public Class CotizacionesTests

    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String) As Cotizaciones
        Dim Cotizacion As New Cotizaciones With {.Numero = Numero, .Mes = "203006", .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Valor = 800, .SitioEntrega = "Bodega cliente", .FormaPago = "Contado", .Garantia = 12}
        Cotizacion.InsertarEncabezado()
        Return Cotizacion
    End Function

    <Fact>
    Public Sub RegistraModificaCargaListaYAnulaCotizaciones()
        Try
            Dim Cotizacion As Cotizaciones = Nueva("96600001", "N41")
            Nueva("96600002", "N41")
            Assert.True(Cotizacion.ValidarExistencia("96600002"))
            Assert.False(Cotizacion.ValidarExistencia("96699999"))
            Cotizacion.TiempoEntrega = "8 dias"
            ' Cotizacion still holds the fields of 96600001 from Nueva, so ModificarEncabezado
            ' writes those back with the new delivery time.
            Cotizacion.ModificarEncabezado("96600001")
            Dim Cargada As New Cotizaciones
            Cargada.CargarEncabezado("96600001")
            Assert.Equal({"N41", "Bodega cliente", "Contado", "8 dias"}, {Cargada.Nit, Cargada.SitioEntrega, Cargada.FormaPago, Cargada.TiempoEntrega})
            Assert.Equal(12D, Cargada.Garantia)
            ' ListarPorNumero matches on a number prefix and returns both quotations in number
            ' order.
            Assert.Equal({"96600001", "96600002"}, Cotizacion.ListarPorNumero("966000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Numero"))))
            Assert.Equal(2, Cotizacion.ListarPorNit("N41").Rows.Count)
            ' An empty prefix matches every number, so it must list as many rows as ListarTodos.
            Assert.Equal(Cotizacion.ListarPorNumero("").Rows.Count, Cotizacion.ListarTodos().Rows.Count)

            Cotizacion.Eliminar("96600002")
            Cargada.CargarEncabezado("96600002")
            ' After Eliminar, the header can still be loaded and reads as anulled.
            Assert.True(Cargada.Anulado)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLCOTIZACIONES WHERE Nit = 'N41'")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasSeCarganModificanYBorran()
        Try
            ' The lines are stored without any header for 96600003, and CargarDetalles finds them
            ' by Numero alone.
            Call New DetallesCotizaciones With {.Numero = "96600003", .Referencia = "R6A", .Cantidad = 2, .Valor = 100}.InsertarDetalle()
            Call New DetallesCotizaciones With {.Numero = "96600003", .Referencia = "R6B", .Cantidad = 3, .Valor = 100}.InsertarDetalle()
            Dim Detalle As New DetallesCotizaciones
            Dim Ids As List(Of Integer) = Detalle.CargarDetalles("96600003").Rows.Cast(Of DataRow).Select(Function(Fila) CInt(Fila("Id"))).ToList()
            Assert.Equal(2, Ids.Count)
            Assert.Equal(0, Detalle.CargarDetalles("96699999").Rows.Count)
            Detalle.CargarDetalle(Ids(1))
            Assert.Equal("R6B", Detalle.Referencia)
            Detalle.Cantidad = 5
            Detalle.Modificar(Ids(1))
            Detalle.AgregarDetalleEliminar(Ids(0))
            Detalle.Eliminar()
            ' The format {1:0} drops the decimals from Cantidad, so the one remaining line, R6B
            ' with quantity 5, renders as R6B 5.
            Assert.Equal({"R6B 5"}, Detalle.CargarDetalles("96600003").Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1:0}", Fila("Referencia"), Fila("Cantidad"))))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESCOTIZACIONES WHERE Numero = '96600003'")
        End Try
    End Sub

End Class
