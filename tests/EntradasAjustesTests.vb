''' <summary>
''' Covers adjustment entries and their lines; the helper takes the lines as pairs of reference and
''' quantity. The second test seeds a kardex row and checks that removing queued lines takes their
''' quantity back out of it.
''' </summary>
<Collection("BaseDatos")>
Public Class EntradasAjustesTests

    Private Shared Sub EntradaAjuste(ByVal Numero As String, ByVal Mes As String, ByVal ParamArray Lineas() As Object)
        Call New EntradasAjustes With {.Numero = Numero, .Mes = Mes, .Fecha = Today, .Bodega = "AJ", .FechaCreacion = Today, .ClaveUsuario = "ana", .Observaciones = "Conteo"}.InsertarEncabezado()
        ' Steps two at a time, with references at even positions and quantities at odd ones, so
        ' the helper needs an even count of arguments.
        For i As Integer = 0 To Lineas.Length - 1 Step 2
            Call New DetallesEntradasAjustes With {.Numero = Numero, .Referencia = Lineas(i), .Descripcion = "Linea", .Cantidad = Lineas(i + 1), .Saldo = 1, .Ccostos = "CC"}.InsertarDetalle()
        Next
    End Sub

    <Fact>
    Public Sub RegistraCargaModificaYListaEntradasPorAjuste()
        EntradaAjuste("EA1", "209301", "AJ1", 2D, "AJ2", 3D)
        EntradaAjuste("EA2", "209301", "AJ1", 1D)
        Dim Ajustes As New EntradasAjustes
        Assert.True(Ajustes.ValidarExistencia("EA2"))
        Assert.False(Ajustes.ValidarExistencia("EA9"))

        Ajustes.CargarEncabezado("EA1")
        Assert.Equal("AJ", Ajustes.Bodega)
        Ajustes.Observaciones = "Reconteo"
        Ajustes.ModificarEncabezado("EA1")
        Dim Cargado As New EntradasAjustes
        Cargado.CargarEncabezado("EA1")
        Assert.Equal("Reconteo", Cargado.Observaciones)
        ' A2 sits inside EA2, so the number search matches within the text.
        Assert.Equal("EA2", Ajustes.ListarPorNumero("A2").Rows(0)("NUMERO"))
        Assert.Equal(2, Ajustes.ListarTodos().Select("NUMERO IN ('EA1', 'EA2')").Length)

        Dim Lineas As DataTable = New DetallesEntradasAjustes().CargarDetalles("EA1")
        Assert.Equal(2, Lineas.Rows.Count)
        Dim Linea As New DetallesEntradasAjustes
        Linea.CargarDetalle(Lineas.Rows(0)("ID"))
        Assert.Equal("AJ1", Linea.Referencia)
        Linea.Cantidad = 8
        Linea.Modificar(Linea.Id)
        ' Rows(0) is AJ1, the line changed above, so its quantity now reads 8.
        Assert.Equal(8D, CDec(Linea.CargarDetalles("EA1").Rows(0)("CANTIDAD")))
    End Sub

    <Fact>
    Public Sub QuitarLineasDeUnaEntradaPorAjusteLasDescuentaDelKardexDeSuBodegaYMes()
        Kardex("AJ", "209302", "AJ3", 0, Entradas:=10)
        EntradaAjuste("EA3", "209302", "AJ3", 4D, "AJ4", 2D)
        Dim Lineas As DataTable = New DetallesEntradasAjustes().CargarDetalles("EA3")

        Dim Detalle As New DetallesEntradasAjustes
        For Each Linea As DataRow In Lineas.Rows
            Detalle.AgregarDetalleEliminar(Linea("ID"))
        Next
        Detalle.Eliminar()

        ' The kardex started with 10 special entries for AJ3, and removing its 4-unit line leaves
        ' 6. AJ4 had no kardex row and is not checked.
        Assert.Equal(6D, Existencias("AJ", "209302", "AJ3").EntradasEspeciales)
        Assert.Equal(0, Detalle.CargarDetalles("EA3").Rows.Count)
        ' Eliminar empties the queue after it runs.
        Assert.Empty(Detalle.DetallesEliminados)
    End Sub

End Class
