''' <summary>
''' Runs cause types through insert, edit, load, search and delete, and every result is read back
''' from the database.
''' </summary>
<Collection("BaseDatos")>
Public Class TiposCausasTests

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaTiposDeCausa()
        Dim Tipo As New TiposCausasBO With {.Codigo = "XC1", .Nombre = "Metodo"}
        Tipo.Insertar()
        Tipo.Codigo = "XC2"
        Tipo.Nombre = "Mano de obra"
        Tipo.Insertar()

        Tipo.Nombre = "Metodo de trabajo"
        Tipo.Modificar("XC1")
        Dim Cargado As New TiposCausasBO
        Cargado.CargarCausa("XC1")
        Assert.Equal("Metodo de trabajo", Cargado.Nombre)
        ' Codes are expected in ascending order, XC1 before XC2.
        Assert.Equal({"XC1", "XC2"}, Tipo.ListarPorCodigo("XC").Rows.Cast(Of DataRow)().Select(Function(Fila) CStr(Fila("Codigo"))))
        ' "de ob" is part of "Mano de obra" but not of "Metodo de trabajo", so row 0 is XC2.
        Assert.Equal("XC2", Tipo.ListarPorNombre("de ob").Rows(0)("Codigo"))
        ' The LIKE filter on the DataTable ignores any row whose code does not start with XC.
        Assert.Equal(2, Tipo.ListarTodos().Select("Codigo LIKE 'XC*'").Length)

        Tipo.Eliminar("XC1")
        Tipo.Eliminar("XC2")
        Assert.False(Tipo.ValidarExistencia("XC1"))
        Assert.Equal(0, Tipo.ListarPorCodigo("XC").Rows.Count)
    End Sub

End Class
