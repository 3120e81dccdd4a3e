''' <summary>
''' Tests transfers from warehouse TA to TB. A helper inserts a header under a number the caller
''' chooses and returns the ids of its lines, which the tests use to load, edit and remove lines.
''' Annulment and line removal are checked against kardex rows seeded in both warehouses and read
''' back with Existencias and Historial.
''' </summary>
<Collection("BaseDatos")>
Public Class TrasladosBodegasTests

    ''' <summary>A transfer from warehouse TA to TB with one line a reference; the ids of its lines.</summary>
    Private Shared Function Traslado(ByVal Numero As String, ByVal Mes As String, ByVal ParamArray Lineas() As Object) As List(Of Integer)
        Call New TrasladosBodegas With {.Numero = Numero, .Mes = Mes, .Fecha = Today, .Bodega = "TA", .BodegaHacia = "TB", .FechaCreacion = Today, .ClaveUsuario = "ana", .Observaciones = "A tienda"}.InsertarEncabezado()
        ' The function name serves as the return value, so callers get the list filled here, in
        ' the order the lines were given.
        Traslado = New List(Of Integer)
        For i As Integer = 0 To Lineas.Length - 1 Step 2
            ' InsertarDetalle returns the new line's id; Lineas alternates reference and quantity,
            ' so it must come in pairs.
            Traslado.Add(New DetallesTrasladosBodegas With {.Numero = Numero, .Referencia = Lineas(i), .Descripcion = "Linea", .Cantidad = Lineas(i + 1), .Ccostos = "CC", .CcostosDesde = "CC"}.InsertarDetalle())
        Next
    End Function

    <Fact>
    Public Sub RegistraCargaModificaYListaTraslados()
        Dim Lineas As List(Of Integer) = Traslado("TR1", "209401", "TR1", 2D, "TR2", 3D)
        Traslado("TR2", "209401", "TR1", 1D)
        Dim Traslados As New TrasladosBodegas
        Assert.True(Traslados.ValidarExistencia("TR2"))
        Assert.False(Traslados.ValidarExistencia("TR9"))

        Traslados.CargarEncabezado("TR1")
        Assert.Equal("TB", Traslados.BodegaHacia)
        Traslados.BodegaHacia = "TC"
        Traslados.ModificarEncabezado("TR1")
        Dim Cargado As New TrasladosBodegas
        Cargado.CargarEncabezado("TR1")
        Assert.Equal("TC", Cargado.BodegaHacia)
        Assert.Equal("A tienda", Cargado.Observaciones)
        ' The fragment "R1" is enough to find TR1 by number.
        Assert.Equal("TR1", Traslados.ListarPorNumero("R1").Rows(0)("Numero"))
        Assert.Equal(2, Traslados.ListarTodos().Select("Numero IN ('TR1', 'TR2')").Length)

        Dim Linea As New DetallesTrasladosBodegas
        ' Lineas(1) is the id of the second line, the one for TR2.
        Linea.CargarDetalle(Lineas(1))
        Assert.Equal("TR2", Linea.Referencia)
        Linea.Cantidad = 6
        Linea.Modificar(Linea.Id)
        Dim Cargadas As DataTable = Linea.CargarDetalles("TR1")
        Assert.Equal(2, Cargadas.Rows.Count)
        Assert.Equal(6D, CDec(Cargadas.Rows(1)("Cantidad")))
        Assert.Equal("CC", Cargadas.Rows(1)("CcostosDesde"))
    End Sub

    <Fact>
    Public Sub AnularUnTrasladoLoReversaEnLasDosBodegas()
        Producto("TR3")
        Kardex("TA", "209402", "TR3", 20, Ventas:=5)
        Kardex("TB", "209402", "TR3", 0, Entradas:=5)
        Traslado("TR3", "209402", "TR3", 5D)

        Call New TrasladosBodegas().Eliminar("TR3", "209402")

        ' TA was seeded with 5 sales and TB with 5 entries for the transfer; annulling the 5-unit
        ' line takes both back to 0.
        Assert.Equal(0D, Existencias("TA", "209402", "TR3").Ventas)
        Assert.Equal(0D, Existencias("TB", "209402", "TR3").EntradasEspeciales)
        Dim Filas As DataTable = Historial("TR3", 10)
        Assert.Equal("TA", Filas.Rows(0)("Bodega"))
        ' In the history, TA ends at its 20 in stock once the 5 units return, and TB drops from 5
        ' to 0.
        Assert.Equal(20D, CDec(Filas.Rows(0)("SaldoFinal")))
        Assert.Equal(5D, CDec(Filas.Rows(1)("SaldoInicial")))
        Assert.Equal(0D, CDec(Filas.Rows(1)("SaldoFinal")))
        Assert.Equal("3", Filas.Rows(1)("Proceso"))
        Dim Anulado As New TrasladosBodegas
        Anulado.CargarEncabezado("TR3")
        Assert.True(Anulado.Anulado)
    End Sub

    <Fact>
    Public Sub QuitarLineasLasDevuelveALaBodegaDeOrigenYLasBorra()
        Kardex("TA", "209403", "TR4", 20, Salidas:=7)
        Kardex("TB", "209403", "TR4", 0, Entradas:=7)
        Dim Lineas As List(Of Integer) = Traslado("TR4", "209403", "TR4", 4D, "TR5", 1D)

        Dim Detalle As New DetallesTrasladosBodegas
        Detalle.AgregarDetalleEliminar(Lineas(0))
        Detalle.Eliminar()

        ' Removing the 4-unit TR4 line leaves 7 - 4 = 3 on both sides: special exits in TA and
        ' special entries in TB.
        Assert.Equal(3D, Existencias("TA", "209403", "TR4").SalidasEspeciales)
        Assert.Equal(3D, Existencias("TB", "209403", "TR4").EntradasEspeciales)
        Assert.Equal(2, Historial("TR4", 10).Rows.Count)
        Assert.Equal(1, Detalle.CargarDetalles("TR4").Rows.Count)
        Assert.Empty(Detalle.DetallesEliminados)
    End Sub

End Class
