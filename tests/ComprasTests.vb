''' <summary>
''' Tests purchases and their lines against the kardex. Registrar writes a header in month '01' for
''' warehouse BC8, and Linea adds a line in cost centre CC8 and returns its Id. Kardex and
''' ComprasKardex write and read the kardex row those purchases touch. Annulling a purchase or
''' deleting lines is expected to subtract the line quantities from the kardex Compras. Annulling
''' also logs each line in the stock history that Historial reads back.
''' </summary>
<Collection("BaseDatos")>
Public Class ComprasTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String, ByVal Factura As String)
        Call New Compras With {.Numero = Numero, .Mes = "01", .Fecha = Today, .Vencimiento = Today.AddDays(30), .FechaCreacion = Now,
            .Factura = Factura, .Nit = Nit, .Bodega = "BC8", .Valor = 1000, .Iva = 190, .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    Private Shared Function Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal) As Integer
        Return New DetallesCompras With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Tela " & Referencia, .Valor = 100,
            .Cantidad = Cantidad, .Ccostos = "CC8", .UnidadMedida = "MT"}.InsertarDetalle()
    End Function

    ''' <summary>A kardex row of the month "01" in warehouse Bodega and cost centre CC8.</summary>
    Friend Shared Sub Kardex(ByVal Bodega As String, ByVal Referencia As String, ByVal SaldoInicial As Decimal, ByVal Compras As Decimal)
        ' Month and cost centre match what Registrar and Linea use, so purchase lines with the
        ' same warehouse and reference act on this row.
        Call New Movimientos With {.Bodega = Bodega, .Mes = "01", .Ccostos = "CC8", .Referencia = Referencia, .SaldoInicial = SaldoInicial,
            .Compras = Compras, .FechaUltimaCompra = Today}.Insertar()
    End Sub

    ''' <summary>The Compras quantity of a kardex row made by Kardex; -1 when there is none.</summary>
    Friend Shared Function ComprasKardex(ByVal Bodega As String, ByVal Referencia As String) As Decimal
        Dim Movimiento As New Movimientos
        ' ValidarExistencia also loads the row into Movimiento, which is why Compras can be
        ' returned right after it; -1 marks a missing row.
        If Not Movimiento.ValidarExistencia(Bodega, "01", "CC8", Referencia) Then Return -1
        Return Movimiento.Compras
    End Function

    ''' <summary>The stock history rows written for a document number, by reference.</summary>
    Friend Shared Function Historial(ByVal Numero As String) As DataTable
        Dim Tabla As New DataTable
        ' Uses the shared connection opened for the tests, binds the number as a parameter, and
        ' sorts rows by reference so callers can index them.
        Using Adaptador As New SqlDataAdapter("SELECT * FROM TBLHISTORIALMOVIMIENTOS WHERE Numero = @Numero ORDER BY Referencia", CapaDatos.Conectar.Conexion)
            Adaptador.SelectCommand.Parameters.AddWithValue("@Numero", Numero)
            Adaptador.Fill(Tabla)
        End Using
        Return Tabla
    End Function

    <Fact>
    Public Sub RegistraModificaYBuscaComprasConSusLineas()
        Registrar("98191", "NIT81", "F-1")
        Registrar("98192", "NIT81", "F-2")
        Dim Id As Integer = Linea("98191", "RC80", 3)
        Linea("98191", "RC81", 2)
        Dim Compra As New Compras
        Assert.True(Compra.ValidarExistencia("98192"))
        Assert.False(Compra.ValidarExistencia("98199"))
        ' Invoice existence is checked per supplier: the same invoice under another Nit does not
        ' count.
        Assert.True(Compra.ValidarExistenciarFactura("F-2", "NIT81"))
        Assert.False(Compra.ValidarExistenciarFactura("F-2", "NIT82"))

        Compra.CargarEncabezado("98191")
        Compra.Valor = 1500
        Compra.ModificarEncabezado("98191")
        Dim Cargada As New Compras
        Cargada.CargarEncabezado("98191")
        Assert.Equal(1500D, Cargada.Valor)
        Assert.Equal("F-1", Cargada.Factura)
        Assert.False(Cargada.Anulado)

        Assert.Equal(2, Compra.ListarPorNit("NIT81").Rows.Count)
        Assert.Equal("98191", Compra.ListarPorNumero("9819").Rows(0)("Numero"))
        Assert.Equal(2, Compra.ListarTodos().Select("Nit = 'NIT81'").Length)
        ' The highest purchase number inserted so far is expected here, as an integer.
        Assert.Equal(98192, Compra.UltimaInsertada())

        Dim Detalle As New DetallesCompras
        Assert.Equal(2, Detalle.CargarDetalles("98191").Rows.Count)
        Detalle.CargarDetalle(Id)
        Detalle.Cantidad = 5
        Detalle.Modificar(Id)
        Dim Leida As New DetallesCompras
        Leida.CargarDetalle(Id)
        Assert.Equal(5D, Leida.Cantidad)
        Assert.Equal("RC80", Leida.Referencia)
    End Sub

    <Fact>
    Public Sub AnularUnaCompraDescuentaSusLineasDelKardexYLasRegistraEnElHistorial()
        Kardex("BC8", "RC83", 50, 10)
        Registrar("98103", "NIT83", "F-3")
        Linea("98103", "RC83", 8)
        Linea("98103", "RC84", 4)

        ' Eliminar annuls rather than deletes: the header stays and is marked Anulado, and both
        ' lines remain.
        Call New Compras().Eliminar("98103")

        ' RC83 Compras goes from 10 to 10 - 8 = 2. RC84 had no kardex row, and none is created for
        ' it.
        Assert.Equal(2D, ComprasKardex("BC8", "RC83"))
        Assert.Equal(-1D, ComprasKardex("BC8", "RC84"))
        Dim Filas As DataTable = Historial("98103")
        Assert.Equal(2, Filas.Rows.Count)
        ' History row for RC83: opening 50 + 10 = 60, minus 8, leaves 52. RC84 starts from 0 and
        ' ends at -4.
        Assert.Equal(New Object() {60D, 8D, 52D}, New Object() {Filas.Rows(0)("SaldoInicial"), Filas.Rows(0)("Resta"), Filas.Rows(0)("SaldoFinal")})
        Assert.Equal(New Object() {0D, 4D, -4D}, New Object() {Filas.Rows(1)("SaldoInicial"), Filas.Rows(1)("Resta"), Filas.Rows(1)("SaldoFinal")})
        Dim Compra As New Compras
        Compra.CargarEncabezado("98103")
        Assert.True(Compra.Anulado)
        Assert.Equal(2, New DetallesCompras().CargarDetalles("98103").Rows.Count)
    End Sub

    <Fact>
    Public Sub BorrarLineasDevuelveSuCantidadAlKardexYLasElimina()
        Kardex("BC8", "RC85", 0, 20)
        Registrar("98105", "NIT85", "F-5")
        Dim Primera As Integer = Linea("98105", "RC85", 6)
        Dim Segunda As Integer = Linea("98105", "RC86", 1)
        Dim Tercera As Integer = Linea("98105", "RC85", 2)

        Dim Detalle As New DetallesCompras
        ' Lines are queued for deletion and then removed together by the argument-less Eliminar,
        ' which also empties the queue.
        Detalle.AgregarDetalleEliminar(Primera)
        Detalle.AgregarDetalleEliminar(Segunda)
        Detalle.Eliminar()

        ' Only queued lines count: RC85 Compras goes from 20 to 20 - 6 = 14, and the 2 of the
        ' untouched third line stays in. RC86 has no kardex row.
        Assert.Equal(14D, ComprasKardex("BC8", "RC85"))
        Assert.Equal(0, Detalle.DetallesEliminados.Count)
        Dim Quedan As DataTable = Detalle.CargarDetalles("98105")
        Assert.Equal(1, Quedan.Rows.Count)
        Assert.Equal(Tercera, Quedan.Rows(0)("Id"))
    End Sub

End Class
