''' <summary>
''' Covers company records in the master database: insert, load, update, searches and delete. The
''' first test expects ListarTodos to be empty at its end, so it assumes no other companies are
''' stored there.
''' </summary>
<Collection("BaseDatos")>
Public Class EmpresasTests

    Private Shared Sub Registrar(ByVal Codigo As String, ByVal Nombre As String)
        Dim Empresa As New Empresas With {.Codigo = Codigo, .Nombre = Nombre, .Nit = "900" & Codigo, .Motor = 1, .Loginbd = "sa"}
        Empresa.Insertar()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaEmpresasEnLaBaseMaestra()
        Registrar("E1", "Textiles Andinos")
        Registrar("E2", "Tornillos del Valle")
        Dim Empresa As New Empresas
        Assert.True(Empresa.ValidarExistencia("E1"))

        Empresa.CargarEmpresa("E1")
        Empresa.Direccion = "Calle 10 # 5-20"
        Empresa.Modificar("E1")
        Dim Cargada As New Empresas
        Cargada.CargarEmpresa("E1")
        Assert.Equal("Textiles Andinos", Cargada.Nombre)
        Assert.Equal("Calle 10 # 5-20", Cargada.Direccion)

        Assert.Equal(1, Empresa.ListarPorLetra("Torn").Rows.Count)
        Assert.Equal(2, Empresa.ListarPorCodigo("E").Rows.Count)
        Assert.Equal(0, Empresa.ListarPorNombre("Inexistente").Rows.Count)

        Empresa.Eliminar("E1")
        Empresa.Eliminar("E2")
        Assert.False(Empresa.ValidarExistencia("E1"))
        Assert.Equal(0, Empresa.ListarTodos().Rows.Count)
    End Sub

    <Fact>
    Public Sub ModificarEscribeTodosLosCamposDesdeLosDelObjeto()
        Registrar("E3", "Hilanderia del Norte")
        Try
            ' A fresh object has only Nombre and Motor set, and Modificar writes every field from
            ' it, so the fields left unset come back null.
            Dim Empresa As New Empresas With {.Nombre = "Hilanderia del Norte SAS", .Motor = "2"}
            Empresa.Modificar("E3")
            Dim Cargada As New Empresas
            Cargada.CargarEmpresa("E3")
            Assert.Equal("Hilanderia del Norte SAS", Cargada.Nombre)
            ' Motor was given as text and reads back as a number equal to 2.
            Assert.Equal(2D, CDec(Cargada.Motor))
            Assert.Null(Cargada.Nit)
            Assert.Null(Cargada.Loginbd)
        Finally
            ' Runs even when an assertion fails, so E3 does not stay behind for the other test.
            Call New Empresas().Eliminar("E3")
        End Try
    End Sub

End Class
