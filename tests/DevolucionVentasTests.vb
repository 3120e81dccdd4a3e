''' <summary>
''' Tests DevolucionVentas sales returns and their DetallesDevolucionVentas lines for month 203006.
''' Nueva inserts a header for invoice 96100001 and returns the instance for further edits, and
''' Linea inserts a line by return number alone. Each test wraps its work in Try/Finally and deletes
''' its rows with raw SQL through Ventas.Ejecutar, since anulling leaves the header in place. The
''' anulment test also prepares and clears inventory through Ventas.Surtir and
''' Ventas.BorrarInventario.
''' </summary>
<Collection("BaseDatos")>
Public Class DevolucionVentasTests

    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String) As DevolucionVentas
        Dim Devolucion As New DevolucionVentas With {.Numero = Numero, .Mes = "203006", .Fecha = #6/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Factura = "96100001", .Bodega = "B6", .Valor = 300, .NoCartera = 1}
        Devolucion.InsertarEncabezado()
        Return Devolucion
    End Function

    Private Shared Sub Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal)
        Call New DetallesDevolucionVentas With {.Numero = Numero, .Referencia = Referencia, .Cantidad = Cantidad, .Valor = 100, .Ccostos = "CC"}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaCargaYListaDevoluciones()
        Try
            Dim Devolucion As DevolucionVentas = Nueva("96800001", "N21")
            Nueva("96800002", "N21")
            Assert.True(Devolucion.ValidarExistencia("96800002"))
            Assert.False(Devolucion.ValidarExistencia("96899999"))
            Devolucion.Valor = 450
            Devolucion.TrasladoGM = 1
            ' Devolucion still holds the fields of 96800001 from Nueva, so ModificarEncabezado
            ' writes them back with the new Valor and TrasladoGM.
            Devolucion.ModificarEncabezado("96800001")
            Dim Cargada As New DevolucionVentas
            Cargada.CargarEncabezado("96800001")
            Assert.Equal({"N21", "96100001"}, {Cargada.Nit, Cargada.Factura})
            ' NoCartera was set only by Nueva, so reading 1 shows it survived the edit.
            Assert.Equal({450D, 1D, 1D}, {Cargada.Valor, Cargada.TrasladoGM, Cargada.NoCartera})
            Assert.Equal({"96800001", "96800002"}, Devolucion.ListarPorNumero("968000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Numero"))))
            Assert.Equal(2, Devolucion.ListarPorNit("N21").Rows.Count)
            ' An empty prefix matches every number, so both listings must have the same row count.
            Assert.Equal(Devolucion.ListarPorNumero("").Rows.Count, Devolucion.ListarTodos().Rows.Count)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDEVOLUCIONVENTAS WHERE Nit = 'N21'")
        End Try
    End Sub

    <Fact>
    Public Sub AnularVuelveASacarLasCantidadesDelInventarioYBorraLaCuenta()
        Ventas.Surtir("R6A", 10, 4)
        Try
            Dim Devolucion As DevolucionVentas = Nueva("96800003", "N22")
            Linea("96800003", "R6A", 2)
            Linea("96800003", "R6B", 1)
            ' A receivable with the same number and month, for -300, is what anulling the return
            ' is expected to delete.
            Call New CuentasxCobrar With {.Numero = "96800003", .Mes = "203006", .Nit = "N22", .Valor = -300, .Fecha = #6/3/2030#, .Vencimiento = #6/3/2030#, .FechaCreacion = #6/3/2030#}.InsertarEncabezado()

            ' Eliminar takes the return number and a user name. It anuls the header, reverses each
            ' line in inventory and removes the matching receivable.
            Devolucion.Eliminar("96800003", "LUIS")

            Assert.Equal(6D, Ventas.Vendidas("R6A"))
            ' HistorialVenta yields one formatted string per line, in line order: R6A and then
            ' R6B.
            Assert.Equal({"R6A 9 4 6 0 2 4", "R6B 9 4 0 0 1 -1"}, Ventas.HistorialVenta("96800003"))
            Assert.False(New CuentasxCobrar().ValidarExistencia("96800003", "203006"))
            Dim Cargada As New DevolucionVentas
            Cargada.CargarEncabezado("96800003")
            Assert.True(Cargada.Anulado)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDEVOLUCIONVENTAS WHERE Nit = 'N22'", "DELETE FROM TBLDETALLESDEVOLUCIONVENTAS WHERE Numero = '96800003'")
            Ventas.BorrarInventario("96800003")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasSeCarganModificanYBorran()
        Try
            ' The lines are added with no header for 96800004, and CargarDetalles finds them by
            ' Numero alone.
            Linea("96800004", "R6A", 2)
            Linea("96800004", "R6B", 3)
            Dim Detalle As New DetallesDevolucionVentas
            Dim Ids As List(Of Integer) = Detalle.CargarDetalles("96800004").Rows.Cast(Of DataRow).Select(Function(Fila) CInt(Fila("Id"))).ToList()
            Assert.Equal(2, Ids.Count)
            Assert.Equal(0, Detalle.CargarDetalles("96899999").Rows.Count)
            Detalle.CargarDetalle(Ids(1))
            Assert.Equal("R6B", Detalle.Referencia)
            Detalle.Cantidad = 4
            Detalle.Modificar(Ids(1))
            Detalle.AgregarDetalleEliminar(Ids(0))
            ' Ids(0) was only queued by AgregarDetalleEliminar, and the parameterless Eliminar
            ' deletes it. That leaves R6B with its new quantity of 4, which {1:0} prints without
            ' decimals.
            Detalle.Eliminar()
            Assert.Equal({"R6B 4"}, Detalle.CargarDetalles("96800004").Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1:0}", Fila("Referencia"), Fila("Cantidad"))))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESDEVOLUCIONVENTAS WHERE Numero = '96800004'")
        End Try
    End Sub

End Class
