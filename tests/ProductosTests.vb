''' <summary>
''' Covers the product catalogue. The tests run the full insert, load, modify, search and delete
''' cycle, page by reference and check the record count. They also read the monthly per-warehouse
''' balance from the stock movement table. Registrar gives every product the same prices and dates,
''' so the tests can check which fields survive a partial update. Tests that add several products
''' delete them in a Finally block, so a failed assert does not leave them behind.
''' </summary>
<Collection("BaseDatos")>
Public Class ProductosTests

    ''' <summary>
    ''' Every product gets base price 1000, sale price 1500, minimum stock 5 and a new-price date of
    ''' February 1, 2024.
    ''' </summary>
    Private Shared Sub Registrar(ByVal Referencia As String, ByVal Nombre As String, ByVal ReferenciaProveedor As String)
        Dim Producto As New Productos With {.Referencia = Referencia, .Nombre = Nombre, .ReferenciaProveedor = ReferenciaProveedor,
            .UnidadMedida = "UND", .PrecioBase = 1000D, .PrecioVenta1 = 1500D, .StockMinimo = 5D, .FechaNuevoPbv = #2/1/2024#}
        Producto.Insertar()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaProductos()
        Registrar("PD-1", "Camisa polo azul", "HX-77")
        Registrar("PD-2", "Camisa oxford blanca", "HX-78")
        Dim Producto As New Productos
        Assert.True(Producto.ValidarExistencia("PD-2"))
        Assert.False(Producto.ValidarExistencia("PD-9"))

        Producto.CargarProducto("PD-1")
        ' Only PrecioVenta1 and StockMaximo change; the asserts then check that the name, base
        ' price and date are kept.
        Producto.PrecioVenta1 = 1750D
        Producto.StockMaximo = 80D
        Producto.Modificar("PD-1")
        Dim Cargado As New Productos
        Cargado.CargarProducto("PD-1")
        Assert.Equal("Camisa polo azul", Cargado.Nombre)
        Assert.Equal(1750D, Cargado.PrecioVenta1)
        Assert.Equal(80D, Cargado.StockMaximo)
        Assert.Equal(1000D, Cargado.PrecioBase)
        Assert.Equal(#2/1/2024#, Cargado.FechaNuevoPbv)

        ' The name search finds both shirts. ListarPorLetra matches the start of the name,
        ' ListarPorReferenciaProveedor matches a fragment inside HX-78, and ListarPorReferencia
        ' matches a reference prefix.
        Assert.Equal(2, Producto.ListarPorNombre("Camisa").Rows.Count)
        Assert.Equal("PD-2", Producto.ListarPorLetra("Camisa ox").Rows(0)("REFERENCIA"))
        Assert.Equal("PD-2", Producto.ListarPorReferenciaProveedor("X-78").Rows(0)("REFERENCIA"))
        Assert.Equal(2, Producto.ListarPorReferencia("PD-").Rows.Count)
        Assert.Equal(0, Producto.ListarPorReferencia("ZZ").Rows.Count)

        Producto.Eliminar("PD-1")
        Producto.Eliminar("PD-2")
        Assert.False(Producto.ValidarExistencia("PD-1"))
        Assert.Equal(0, Producto.ListarPorNombre("Camisa").Rows.Count)
    End Sub

    <Fact>
    Public Sub PaginaLasReferenciasEnOrden()
        For i As Integer = 1 To 5
            Registrar("PG-" & i, "Pantalon " & i, "")
        Next
        Try
            Dim Producto As New Productos
            ' The first argument is the number of rows skipped and the second is the page size.
            ' Skipping 2 of PG-1 to PG-5 gives PG-3 and PG-4; skipping 4 leaves only PG-5.
            Dim Pagina As DataTable = Producto.ListarPaginarPorReferencia(2, 2, "PG-")
            Assert.Equal(New Object() {"PG-3", "PG-4"}, Pagina.Rows.Cast(Of DataRow)().Select(Function(Fila) Fila("REFERENCIA")).ToArray())
            Assert.Equal(1, Producto.ListarPaginarPorReferencia(4, 2, "PG-").Rows.Count)
        Finally
            For i As Integer = 1 To 5
                Call New Productos().Eliminar("PG-" & i)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub TotalRegistrosCuentaLosProductos()
        Dim Producto As New Productos
        ' Counts are taken relative to Antes, because the table can hold other products.
        Dim Antes As Integer = Producto.TotalRegistros()
        For i As Integer = 1 To 3
            Registrar("PT-" & i, "Media " & i, "")
        Next
        Try
            Assert.Equal(Antes + 3, Producto.TotalRegistros())
            Producto.Eliminar("PT-1")
            Assert.Equal(Antes + 2, Producto.TotalRegistros())
        Finally
            For i As Integer = 1 To 3
                Call New Productos().Eliminar("PT-" & i)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ElMovimientoDelMesDaElSaldoDeCadaBodega()
        ' B1's balance is 10 + 25 + 3 - 12 - 1 = 25 and B2's is 4 - 4 = 0. The April row for B1 is
        ' outside the requested month, so only two rows come back.
        Call New Movimientos With {.Bodega = "B1", .Mes = "202403", .Ccostos = "CC", .Referencia = "PK-1", .SaldoInicial = 10, .Compras = 25,
            .EntradasEspeciales = 3, .Ventas = 12, .SalidasEspeciales = 1, .FechaUltimaCompra = #3/5/2024#}.Insertar()
        Call New Movimientos With {.Bodega = "B2", .Mes = "202403", .Ccostos = "CC", .Referencia = "PK-1", .SaldoInicial = 4, .Ventas = 4,
            .FechaUltimaCompra = #3/5/2024#}.Insertar()
        Call New Movimientos With {.Bodega = "B1", .Mes = "202404", .Ccostos = "CC", .Referencia = "PK-1", .SaldoInicial = 25,
            .FechaUltimaCompra = #4/5/2024#}.Insertar()

        Dim Kardex As DataTable = New Productos().CargarMovimiento("202403", "PK-1")
        Assert.Equal(2, Kardex.Rows.Count)
        ' Warehouse B1 comes first in the result.
        Assert.Equal("B1", Kardex.Rows(0)("BODEGA"))
        Assert.Equal(25D, CDec(Kardex.Rows(0)("SALDO")))
        Assert.Equal(0D, CDec(Kardex.Rows(1)("SALDO")))
    End Sub

End Class
