''' <summary>
''' Covers assembly headers and their parts against the shared database. Headers come from Ensamble,
''' and each carries a reference that can also be used to find it. Parts are listed by their Orden
''' field and are removed through a deletion queue. The last test runs raw SQL and reads a table's
''' column names through the generic helpers.
''' </summary>
<Collection("BaseDatos")>
Public Class EnsambladosTests

    Private Shared Sub Ensamble(ByVal Numero As String, ByVal Referencia As String)
        Call New Ensamblados With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Kit " & Referencia, .Valor = 1000, .FechaCreacion = Today, .ClaveUsuario = "ana", .CodigoConsecutivo = "K"}.InsertarEncabezado()
    End Sub

    <Fact>
    Public Sub RegistraCargaModificaListaYEliminaEnsambles()
        Ensamble("EN1", "KIT1")
        Ensamble("EN2", "KIT2")
        Dim Ensamble1 As New Ensamblados
        Assert.True(Ensamble1.ValidarExistencia("EN2"))
        Assert.False(Ensamble1.ValidarExistencia("EN9"))

        Ensamble1.CargarEncabezado("EN1")
        Assert.Equal("Kit KIT1", Ensamble1.Descripcion)
        Ensamble1.Valor = 1500
        Ensamble1.CodigoConsecutivo = "Z"
        ' CodigoConsecutivo is set to Z here, but the reload shows K, so ModificarEncabezado
        ' writes Valor but not CodigoConsecutivo.
        Ensamble1.ModificarEncabezado("EN1")
        Dim Cargado As New Ensamblados
        ' Besides returning true, this check fills the object from the matching header, which is
        ' why Numero and Valor can be read back.
        Assert.True(Cargado.ValidarEncabezadoReferencia("KIT1"))
        Assert.Equal("EN1", Cargado.Numero)
        Assert.Equal(1500D, Cargado.Valor)
        Assert.Equal("K", Cargado.CodigoConsecutivo)
        Assert.False(Cargado.ValidarEncabezadoReferencia("KIT9"))
        Cargado.CargarEncabezadoReferencia("KIT2")
        Assert.Equal("EN2", Cargado.Numero)
        ' N2 sits inside EN2, so the number search matches within the text.
        Assert.Equal("EN2", Cargado.ListarPorNumero("N2").Rows(0)("Numero"))
        Assert.Equal(2, Cargado.ListarTodos().Select("Numero IN ('EN1', 'EN2')").Length)

        Cargado.Eliminar("EN2")
        Assert.False(Cargado.ValidarExistencia("EN2"))
        Assert.True(Cargado.ValidarExistencia("EN1"))
    End Sub

    <Fact>
    Public Sub LasPartesDeUnEnsambleVanEnSuOrdenYSeQuitan()
        Ensamble("EN3", "KIT3")
        For Each Parte As Object() In {New Object() {"P1", 2}, New Object() {"P2", 1}, New Object() {"P3", 3}}
            Call New DetallesEnsamblados With {.Numero = "EN3", .Referencia = Parte(0), .Descripcion = "Parte", .Cantidad = 4, .Orden = Parte(1), .Ccostos = "CC"}.InsertarDetalle()
        Next
        Dim Detalle As New DetallesEnsamblados
        Dim Partes As DataTable = Detalle.CargarDetalles("EN3")
        ' Parts come back sorted by Orden (1, 2, 3), not in insert order.
        Assert.Equal("P2 P1 P3", String.Join(" ", Partes.Rows.Cast(Of DataRow)().Select(Function(Fila) Fila("Referencia"))))

        Detalle.CargarDetalle(Partes.Rows(0)("Id"))
        Detalle.Cantidad = 6
        Detalle.Orden = 9
        Detalle.Modificar(Detalle.Id)
        Detalle.AgregarDetalleEliminar(Partes.Rows(1)("Id"))
        ' After the update P2 has Orden 9 and P1 is removed, so the order becomes P3 (3) then P2
        ' (9), and row 1 carries the new quantity of 6.
        Detalle.Eliminar()

        Partes = Detalle.CargarDetalles("EN3")
        Assert.Equal("P3 P2", String.Join(" ", Partes.Rows.Cast(Of DataRow)().Select(Function(Fila) Fila("Referencia"))))
        Assert.Equal(6D, CDec(Partes.Rows(1)("Cantidad")))
        Assert.Equal(0, Detalle.CargarDetalles("EN9").Rows.Count)
    End Sub

    <Fact>
    Public Sub ConsultasGenericas()
        Ensamble("EN4", "KIT4")
        Dim Ensambles As New Ensamblados
        Dim Tabla As DataTable = Ensambles.CargarTablaGenerica("SELECT Numero, Referencia FROM TBLENSAMBLADOS WHERE Referencia = 'KIT4'", "Kits")
        Assert.Equal("Kits", Tabla.TableName)
        Assert.Equal("EN4", Tabla.Rows(0)("Numero"))
        Assert.Equal(1, Ensambles.NombreColumnasGenerico("TBLENSAMBLADOS").Select("COLUMN_NAME = 'CodigoConsecutivo'").Length)
    End Sub

End Class
