''' <summary>
''' Drives a stock-adjustment exit through the database: two headers are inserted from the same
''' object and numbered by the database, then one is reloaded and edited. Two detail lines are then
''' added, one is edited and one is removed through the pending-deletion list. Each step reads back
''' through a fresh object or a listing, so a passing check shows the value was stored, not just
''' held in memory.
''' </summary>
<Collection("BaseDatos")>
Public Class SalidasAjustesTests

    <Fact>
    Public Sub RegistraNumeraCargaModificaYQuitaSalidasPorAjuste()
        Dim Salida As New SalidasAjustes With {.Mes = "209303", .Fecha = Today, .Bodega = "AJ", .FechaCreacion = Today, .ClaveUsuario = "ana", .PlanProd = "2", .Cliente = "C1", .Observaciones = "Merma"}
        Salida.InsertarEncabezado()
        Salida.InsertarEncabezado()
        Dim Numeros As DataTable = Salida.ListarTodos()
        Dim Numero As Integer = Numeros.Rows(0)("NUMERO")
        ' The test expects ListarTodos to list the newest number first, so row 0 is the second
        ' insert and row 1 is the first, one lower.
        Assert.Equal(Numero - 1, CInt(Numeros.Rows(1)("NUMERO")))
        Assert.False(Salida.ValidarExistencia("999999"))

        Dim Cargada As New SalidasAjustes
        Cargada.CargarEncabezado(Numero)
        Assert.Equal("Merma", Cargada.Observaciones)
        ' CDec makes the comparison numeric, so the text form of the loaded PlanProd does not
        ' matter.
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

        ' The id of the AJ5 line is queued here and Eliminar deletes it, which leaves AJ6 as the
        ' only row.
        Linea.AgregarDetalleEliminar(Lineas.Rows(0)("ID"))
        Linea.Eliminar()
        Assert.Equal("AJ6", Linea.CargarDetalles(Numero).Rows(0)("REFERENCIA"))
        Assert.Equal(1, Linea.CargarDetalles(Numero).Rows.Count)
    End Sub

End Class
