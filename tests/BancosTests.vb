''' <summary>
''' Exercises the bank catalogue against the shared database. A helper inserts a bank by code. The
''' first test changes a bank, reloads it, searches it by name, partial name and code, then deletes
''' it. The second test checks that an empty search text matches every bank, and it removes its row
''' even when an assertion fails.
''' </summary>
<Collection("BaseDatos")>
Public Class BancosTests

    ''' <summary>
    ''' The account number is built from the code, so Nuevo("B1", ...) stores "CB1". The inserted
    ''' object is returned so the caller can change it and save it again.
    ''' </summary>
    Private Shared Function Nuevo(ByVal Codigo As String, ByVal Nombre As String) As Bancos
        Dim Banco As New Bancos With {.Codigo = Codigo, .Nombre = Nombre, .NumeroCuenta = "C" & Codigo, .CuentaContable = "111005"}
        Banco.Insertar()
        Return Banco
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaBancos()
        Dim Banco As Bancos = Nuevo("B1", "Banco Agrario")
        Nuevo("B2", "Banco de Bogota")
        Assert.True(Banco.ValidarExistencia("B2"))

        Banco.Nombre = "Banco Agrario de Colombia"
        Banco.CuentaContable = "111010"
        Banco.NumeroCuenta = "999"
        Banco.Modificar("B1")
        Dim Cargado As New Bancos
        Cargado.CargarBanco("B1")
        Assert.Equal("Banco Agrario de Colombia", Cargado.Nombre)
        Assert.Equal("999", Cargado.NumeroCuenta)

        ' Both names contain "Banco", so the name search must return both banks.
        Assert.Equal(2, Banco.ListarPorNombre("Banco").Rows.Count)
        ' Only the second bank's name includes "Banco de", so it must be the first row.
        Assert.Equal("B2", Banco.ListarPorLetra("Banco de").Rows(0)("CODIGO"))
        Assert.Equal(0, Banco.ListarPorCodigo("ZZ").Rows.Count)

        Banco.Eliminar("B1")
        Banco.Eliminar("B2")
        Assert.False(Banco.ValidarExistencia("B1"))
    End Sub

    <Fact>
    Public Sub UnTextoVacioListaTodosLosBancos()
        Nuevo("B3", "Banco Popular")
        Try
            Dim Banco As New Bancos
            ' An empty name search must return as many rows as the full listing.
            Assert.Equal(Banco.ListarTodos().Rows.Count, Banco.ListarPorNombre("").Rows.Count)
            Assert.NotEqual(0, Banco.ListarPorCodigo("").Rows.Count)
        Finally
            ' Deleting in Finally removes B3 even when an assertion fails, so later tests in the
            ' collection do not see it.
            Call New Bancos().Eliminar("B3")
        End Try
    End Sub

End Class
