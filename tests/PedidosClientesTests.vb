''' <summary>
''' These tests cover customer orders and their lines. The first test checks which header fields
''' ModificarEncabezado stores, along with search and voiding. The other two tests work on lines
''' under a number that has no header at all. Each test removes its own rows with direct SQL in a
''' Finally block, so a failed assertion does not leave rows behind in the shared database.
''' </summary>
<Collection("BaseDatos")>
Public Class PedidosClientesTests

    Private Shared Function Nuevo(ByVal Numero As String, ByVal Nit As String) As PedidosClientes
        ' FechaDespacho is a week after Fecha, and the same value is checked after the edit.
        Dim Pedido As New PedidosClientes With {.Numero = Numero, .Mes = "203006", .Fecha = #6/3/2030#, .FechaDespacho = #6/10/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Valor = 900, .SitioEntrega = "Planta", .FormaPago = "Credito"}
        Pedido.InsertarEncabezado()
        Return Pedido
    End Function

    Private Shared Function Linea(ByVal Referencia As String, ByVal Cantidad As Decimal, ByVal Cantidad3 As Decimal) As DetallesPedidosClientes
        ' All lines go under the fixed number 96700003, which no header uses; Cantidad2 always
        ' starts at 1.
        Dim Detalle As New DetallesPedidosClientes With {.Numero = "96700003", .Referencia = Referencia, .Cantidad = Cantidad, .Cantidad2 = 1, .Cantidad3 = Cantidad3, .Valor = 100}
        Detalle.InsertarDetalle()
        Return Detalle
    End Function

    <Fact>
    Public Sub RegistraModificaCargaListaYAnulaPedidos()
        Try
            Dim Pedido As PedidosClientes = Nuevo("96700001", "N31")
            Nuevo("96700002", "N31")
            Assert.True(Pedido.ValidarExistencia("96700002"))
            Assert.False(Pedido.ValidarExistenciaPedido("96799999"))
            Pedido.Observaciones = "Empacar por separado"
            ' Nit is changed here, but the reload below still shows N31, so ModificarEncabezado
            ' leaves Nit as it was while storing Observaciones.
            Pedido.Nit = "N39"
            Pedido.ModificarEncabezado("96700001")
            Dim Cargado As New PedidosClientes
            Cargado.CargarEncabezado("96700001")
            Assert.Equal({"N31", "Empacar por separado", "Planta", "Credito"}, {Cargado.Nit, Cargado.Observaciones, Cargado.SitioEntrega, Cargado.FormaPago})
            Assert.Equal(#6/10/2030#, Cargado.FechaDespacho)
            Assert.Equal({"96700001", "96700002"}, Pedido.ListarPorNumero("967000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Numero"))))
            Assert.Equal(2, Pedido.ListarPorNit("N31").Rows.Count)
            ' An empty prefix lists as many rows as ListarTodos.
            Assert.Equal(Pedido.ListarPorNumero("").Rows.Count, Pedido.ListarTodos().Rows.Count)

            Pedido.Eliminar("96700002")
            Cargado.CargarEncabezado("96700002")
            Assert.True(Cargado.Anulado)
        Finally
            ' The cleanup filters on N31, which covers both headers because the Nit edit above was
            ' not stored.
            Ventas.Ejecutar("DELETE FROM TBLPEDIDOSCLIENTES WHERE Nit = 'N31'")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasSeCarganModificanYBorran()
        Try
            Linea("R6A", 2, 0)
            Linea("R6B", 3, 0)
            Dim Detalle As New DetallesPedidosClientes
            Dim Ids As List(Of Integer) = Detalle.CargarDetalles("96700003").Rows.Cast(Of DataRow).Select(Function(Fila) CInt(Fila("Id"))).ToList()
            Assert.Equal(2, Ids.Count)
            Assert.Equal(0, Detalle.CargarDetalles("96799999").Rows.Count)
            Detalle.CargarDetalle(Ids(1))
            Detalle.Cantidad = 6
            Detalle.Modificar(Ids(1))
            ' Looking up the line by reference returns the same id as Ids(1), with the new
            ' quantity and Cantidad2 still at 1.
            Detalle.CargarDetalleLinea("96700003", "R6B")
            Assert.Equal({Ids(1), 6, 1}, {Detalle.Id, CInt(Detalle.Cantidad), CInt(Detalle.Cantidad2)})
            Detalle.AgregarDetalleEliminar(Ids(0))
            Detalle.Eliminar()
            Assert.Equal(1, Detalle.CargarDetalles("96700003").Rows.Count)
        Finally
            ' The lines are removed by number, since no header row was written for them.
            Ventas.Ejecutar("DELETE FROM TBLDETALLESPEDIDOSCLIENTES WHERE Numero = '96700003'")
        End Try
    End Sub

    <Fact>
    Public Sub UnaLineaDespachadaDelTodoQuedaAnulada()
        Try
            Linea("R6A", 4, 4)
            Linea("R6B", 4, 3)
            Dim Detalle As New DetallesPedidosClientes
            ' Where Cantidad3 equals Cantidad (4 and 4), the line is marked Anulado. Where it
            ' falls short (3 of 4), the line stays open. Both lines end with Cantidad2 at 0, down
            ' from 1.
            Detalle.ActualizarUnidad("96700003", "R6A")
            Detalle.ActualizarUnidad("96700003", "R6B")
            ' Each row is formatted as "reference anulado cantidad2", so "R6A 1 0" reads as voided
            ' with Cantidad2 0.
            Assert.Equal({"R6A 1 0", "R6B 0 0"}, Detalle.CargarDetalles("96700003").Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1} {2:0}", Fila("Referencia"), Fila("Anulado"), Fila("Cantidad2"))))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESPEDIDOSCLIENTES WHERE Numero = '96700003'")
        End Try
    End Sub

End Class
