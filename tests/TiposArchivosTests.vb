''' <summary>
''' Runs file types through insert, edit, load, search and delete, and every check reads the rows
''' back from the database.
''' </summary>
<Collection("BaseDatos")>
Public Class TiposArchivosTests

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaTiposDeArchivo()
        Dim Tipo As New TiposArchivosBO With {.Codigo = "XA1", .Nombre = "Formato"}
        Tipo.Insertar()
        Tipo.Codigo = "XA2"
        Tipo.Nombre = "Procedimiento"
        Tipo.Insertar()

        Tipo.Nombre = "Formato controlado"
        Tipo.Modificar("XA1")
        Dim Cargado As New TiposArchivosBO
        Cargado.CargarTipoArchivo("XA1")
        Assert.Equal("Formato controlado", Cargado.Nombre)
        ' Codes are expected in ascending order, XA1 before XA2.
        Assert.Equal({"XA1", "XA2"}, Tipo.ListarPorCodigo("XA").Rows.Cast(Of DataRow)().Select(Function(Fila) CStr(Fila("Codigo"))))
        Assert.Equal("XA2", Tipo.ListarPorNombre("cedim").Rows(0)("Codigo"))
        ' DataTable.Select with LIKE 'XA*' counts only this test's rows, whatever else ListarTodos
        ' returns.
        Assert.Equal(2, Tipo.ListarTodos().Select("Codigo LIKE 'XA*'").Length)

        Tipo.Eliminar("XA1")
        Tipo.Eliminar("XA2")
        Assert.False(Tipo.ValidarExistencia("XA1"))
        Assert.Equal(0, Tipo.ListarPorCodigo("XA").Rows.Count)
    End Sub

End Class
