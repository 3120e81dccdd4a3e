''' <summary>
''' Covers special entries, which the database numbers itself. The helper inserts a header, reads
''' its number back with UltimaInsertada and attaches the lines to that number. Cancelling an entry,
''' or removing queued lines, takes the quantities back out of the kardex for that warehouse and
''' month. Cancelling also writes history rows. Producto, Kardex, Existencias and Historial set up
''' and read that data.
''' </summary>
<Collection("BaseDatos")>
Public Class EntradasEspecialesTests

    ''' <summary>A header in warehouse EE, numbered by the database, with one line a reference.</summary>
    Private Shared Function Entrada(ByVal Mes As String, ByVal ParamArray Lineas() As Object) As String
        Dim Encabezado As New EntradasEspeciales With {.Mes = Mes, .Fecha = Today, .Bodega = "EE", .FechaCreacion = Today, .ClaveUsuario = "ana", .Observaciones = "Entrada " & Mes}
        Encabezado.InsertarEncabezado()
        Dim Numero As String = Encabezado.UltimaInsertada()
        For i As Integer = 0 To Lineas.Length - 1 Step 2
            Call New DetallesEntradasEspeciales With {.Numero = Numero, .Referencia = Lineas(i), .Descripcion = "Linea", .Cantidad = Lineas(i + 1), .Ccostos = "CC", .Valor = 1000}.InsertarDetalle()
        Next
        Return Numero
    End Function

    <Fact>
    Public Sub RegistraNumeraCargaModificaYListaEntradas()
        Dim Primera As String = Entrada("209101", "EE1", 4D, "EE2", 6D)
        Dim Segunda As String = Entrada("209101", "EE1", 1D)
        ' Numbers are consecutive, so the second entry is one above the first.
        Assert.Equal(CInt(Primera) + 1, CInt(Segunda))
        Assert.True(New EntradasEspeciales().ValidarExistencia(Segunda))
        Assert.False(New EntradasEspeciales().ValidarExistencia("999999"))

        Dim Encabezado As New EntradasEspeciales
        Encabezado.CargarEncabezado(Primera)
        Assert.Equal("Entrada 209101", Encabezado.Observaciones)
        Encabezado.Observaciones = "Devolucion de planta"
        Encabezado.Mes = "209112"
        ' Mes was changed too, but the reload keeps 209101: ModificarEncabezado writes
        ' Observaciones and leaves Mes alone.
        Encabezado.ModificarEncabezado(Primera)
        Dim Cargada As New EntradasEspeciales
        Cargada.CargarEncabezado(Primera)
        Assert.Equal("Devolucion de planta", Cargada.Observaciones)
        Assert.Equal("209101", Cargada.Mes)
        ' ListarTodos is expected to list the newest entry first.
        Assert.Equal(Segunda, New EntradasEspeciales().ListarTodos().Rows(0)("NUMERO").ToString())
        Assert.Equal(1, New EntradasEspeciales().ListarPorNumero(Segunda).Select("NUMERO = " & Segunda).Length)

        Dim Lineas As DataTable = New DetallesEntradasEspeciales().CargarDetalles(Primera)
        Assert.Equal(2, Lineas.Rows.Count)
        Dim Linea As New DetallesEntradasEspeciales
        ' Lines come back in insert order, so row 1 is EE2.
        Linea.CargarDetalle(Lineas.Rows(1)("ID"))
        Assert.Equal("EE2", Linea.Referencia)
        Linea.Cantidad = 9
        Linea.Modificar(Linea.Id)
        Assert.Equal(9D, CDec(New DetallesEntradasEspeciales().CargarDetalles(Primera).Rows(1)("CANTIDAD")))
        Assert.Equal(0, New DetallesEntradasEspeciales().CargarDetalles("999999").Rows.Count)
    End Sub

    <Fact>
    Public Sub AnularUnaEntradaDescuentaSusLineasDelKardexYLoDejaEnElHistorial()
        Producto("EE3")
        Kardex("EE", "209102", "EE3", 50, Entradas:=30)
        Dim Numero As String = Entrada("209102", "EE3", 12D, "EE4", 5D)

        ' EE3's kardex starts at 50 with 30 entries, so 30 - 12 leaves 18; EE4 has no kardex row,
        ' and cancelling does not create one.
        Call New EntradasEspeciales().Eliminar(Numero, "luis")

        Assert.Equal(18D, Existencias("EE", "209102", "EE3").EntradasEspeciales)
        Assert.False(New Movimientos().ValidarExistencia("EE", "209102", "CC", "EE4"))
        Dim Filas As DataTable = Historial(Numero, 8)
        Assert.Equal(2, Filas.Rows.Count)
        ' The history balance starts from 80 (the 50 plus 30 seeded) and drops by the 12 cancelled
        ' to 68; EE4 starts from nothing, so it ends at -5.
        Assert.Equal(80D, CDec(Filas.Rows(0)("SaldoInicial")))
        Assert.Equal(68D, CDec(Filas.Rows(0)("SaldoFinal")))
        Assert.Equal(-5D, CDec(Filas.Rows(1)("SaldoFinal")))
        Assert.Equal("luis", Filas.Rows(1)("Usuario"))
        Dim Anulada As New EntradasEspeciales
        Anulada.CargarEncabezado(Numero)
        Assert.True(Anulada.Anulado)
        ' Cancelling keeps both the header, now flagged, and its lines.
        Assert.Equal(2, New DetallesEntradasEspeciales().CargarDetalles(Numero).Rows.Count)

        ' A second cancellation changes nothing: the kardex and the history stay as they were.
        Call New EntradasEspeciales().Eliminar(Numero, "luis")
        Assert.Equal(18D, Existencias("EE", "209102", "EE3").EntradasEspeciales)
        Assert.Equal(2, Historial(Numero, 8).Rows.Count)
    End Sub

    <Fact>
    Public Sub QuitarLineasDescuentaSuCantidadDelKardexYLasBorra()
        Kardex("EE", "209103", "EE5", 0, Entradas:=20)
        Dim Numero As String = Entrada("209103", "EE5", 5D, "EE6", 3D, "EE5", 2D)
        Dim Lineas As DataTable = New DetallesEntradasEspeciales().CargarDetalles(Numero)

        Dim Detalle As New DetallesEntradasEspeciales
        Detalle.AgregarDetalleEliminar(Lineas.Rows(0)("ID"))
        Detalle.AgregarDetalleEliminar(Lineas.Rows(1)("ID"))
        ' Only the first two lines are queued. EE5's 5 units leave 20 - 5 = 15, while the later
        ' EE5 line of 2 stays and is not subtracted.
        Detalle.Eliminar()

        Assert.Equal(15D, Existencias("EE", "209103", "EE5").EntradasEspeciales)
        Assert.Empty(Detalle.DetallesEliminados)
        Dim Quedan As DataTable = Detalle.CargarDetalles(Numero)
        Assert.Equal(1, Quedan.Rows.Count)
        Assert.Equal(Lineas.Rows(2)("ID"), Quedan.Rows(0)("ID"))
    End Sub

    <Fact>
    Public Sub ConsultasGenericasYUltimaEntradaPorOtraConexion()
        Dim Numero As String = Entrada("209104", "EE7", 1D)
        Dim Entradas As New EntradasEspeciales
        ' UltimaInsertada2 reads the same last number through the connection it is given.
        Assert.Equal(CInt(Numero), Entradas.UltimaInsertada2(CapaDatos.Conectar.Conexion))

        Dim Tabla As DataTable = Entradas.CargarTablaGenerica("SELECT NUMERO, MES FROM TBLENTRADASESPECIALES WHERE MES = '209104'", "Entradas")
        Assert.Equal("Entradas", Tabla.TableName)
        Assert.Equal(Numero, Tabla.Rows(0)("NUMERO").ToString())
        Dim Columnas As DataTable = Entradas.NombreColumnasGenerico("TBLDETALLESENTRADASESPECIALES")
        Assert.Equal(1, Columnas.Select("COLUMN_NAME = 'REFERENCIA'").Length)
        ' The details table is expected to have exactly 15 columns.
        Assert.Equal(15, Columnas.Rows.Count)
    End Sub

End Class
