''' <summary>
''' Checks the operation-code entity: insert, update by code, load, existence checks, and searches
''' by name and by code. It then deletes both codes and confirms that no code starting with COP
''' remains.
''' </summary>
<Collection("BaseDatos")>
Public Class CodigosOperacionesTests

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaCodigosDeOperacion()
        Call New CodigosOperacionesBO With {.Codigo = "COP1", .Nombre = "Corte de lamina"}.Insertar()
        Call New CodigosOperacionesBO With {.Codigo = "COP2", .Nombre = "Doblez"}.Insertar()
        ' Only Nombre is set, and Modificar by code changes that row's name; Cargar then fills
        ' Codigo from the stored row.
        Dim Codigos As New CodigosOperacionesBO With {.Nombre = "Doblez de lamina"}
        Codigos.Modificar("COP2")
        Codigos.Cargar("COP2")
        Assert.Equal("Doblez de lamina", Codigos.Nombre)
        Assert.Equal("COP2", Codigos.Codigo)
        Assert.True(Codigos.ValidarExistencia("COP1"))
        Assert.False(Codigos.ValidarExistencia("COP9"))

        Assert.Equal(New Object() {"COP1", "COP2"}, Codigos.ListarPorNombre("de lamina").Rows.Cast(Of DataRow)().Select(Function(F) F("Codigo")))
        Assert.Equal(2, Codigos.ListarPorCodigo("COP").Rows.Count)
        Codigos.Codigo = "OP1"
        ' Without an argument the code search uses the Codigo property, and 'OP1' found inside
        ' 'COP1' still matches.
        Assert.Equal("Corte de lamina", Codigos.ListarPorCodigo().Rows(0)("Nombre"))
        Assert.Equal(0, Codigos.ListarPorNombre("Soldadura").Rows.Count)

        Codigos.Eliminar("COP1")
        Codigos.Eliminar("COP2")
        Assert.Equal(0, Codigos.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(F) F("Codigo").ToString().StartsWith("COP")))
    End Sub

End Class
