<Collection("BaseDatos")>
Public Class AjustesTests

    Private Shared Sub EntradaAjuste(ByVal Numero As String, ByVal Mes As String, ByVal ParamArray Lineas() As Object)
        Call New EntradasAjustes With {.Numero = Numero, .Mes = Mes, .Fecha = Today, .Bodega = "AJ", .FechaCreacion = Today, .ClaveUsuario = "ana", .Observaciones = "Conteo"}.InsertarEncabezado()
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
        Assert.Equal("EA2", Ajustes.ListarPorNumero("A2").Rows(0)("NUMERO"))
        Assert.Equal(2, Ajustes.ListarTodos().Select("NUMERO IN ('EA1', 'EA2')").Length)

        Dim Lineas As DataTable = New DetallesEntradasAjustes().CargarDetalles("EA1")
        Assert.Equal(2, Lineas.Rows.Count)
        Dim Linea As New DetallesEntradasAjustes
        Linea.CargarDetalle(Lineas.Rows(0)("ID"))
        Assert.Equal("AJ1", Linea.Referencia)
        Linea.Cantidad = 8
        Linea.Modificar(Linea.Id)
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

        Assert.Equal(6D, Existencias("AJ", "209302", "AJ3").EntradasEspeciales)
        Assert.Equal(0, Detalle.CargarDetalles("EA3").Rows.Count)
        Assert.Empty(Detalle.DetallesEliminados)
    End Sub

    <Fact>
    Public Sub RegistraNumeraCargaModificaYQuitaSalidasPorAjuste()
        Dim Salida As New SalidasAjustes With {.Mes = "209303", .Fecha = Today, .Bodega = "AJ", .FechaCreacion = Today, .ClaveUsuario = "ana", .PlanProd = "2", .Cliente = "C1", .Observaciones = "Merma"}
        Salida.InsertarEncabezado()
        Salida.InsertarEncabezado()
        Dim Numeros As DataTable = Salida.ListarTodos()
        Dim Numero As Integer = Numeros.Rows(0)("NUMERO")
        Assert.Equal(Numero - 1, CInt(Numeros.Rows(1)("NUMERO")))
        Assert.False(Salida.ValidarExistencia("999999"))

        Dim Cargada As New SalidasAjustes
        Cargada.CargarEncabezado(Numero)
        Assert.Equal("Merma", Cargada.Observaciones)
        Assert.Equal(2D, CDec(Cargada.PlanProd))
        Cargada.Observaciones = "Merma de bodega"
        Cargada.ModificarEncabezado(Numero)
        Assert.Equal("Merma de bodega", Salida.ListarPorNumero(Numero).Select("NUMERO = " & Numero)(0)("OBSERVACIONES"))

        For Each Referencia As String In {"AJ5", "AJ6"}
            Call New DetallesSalidasAjustes With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Linea", .Cantidad = 3, .Ccostos = "CC", .Observacion = "no se guarda"}.InsertarDetalle()
        Next
        Dim Lineas As DataTable = New DetallesSalidasAjustes().CargarDetalles(Numero)
        Assert.Equal(2, Lineas.Rows.Count)
        Dim Linea As New DetallesSalidasAjustes
        Linea.CargarDetalle(Lineas.Rows(1)("ID"))
        Assert.Equal("AJ6", Linea.Referencia)
        Linea.Cantidad = 5
        Linea.Modificar(Linea.Id)
        Assert.Equal(5D, CDec(Linea.CargarDetalles(Numero).Rows(1)("CANTIDAD")))

        Linea.AgregarDetalleEliminar(Lineas.Rows(0)("ID"))
        Linea.Eliminar()
        Assert.Equal("AJ6", Linea.CargarDetalles(Numero).Rows(0)("REFERENCIA"))
        Assert.Equal(1, Linea.CargarDetalles(Numero).Rows.Count)
    End Sub

End Class
