''' <summary>
''' Covers the client entity: Registrar inserts a client with fixed credit, discount and date
''' fields, and the tests load, update, search and delete by Nit. Modificar writes all the loaded
''' fields back, so values the test does not change, such as the name, regime and birth date, must
''' come through the update unchanged.
''' </summary>
<Collection("BaseDatos")>
Public Class ClientesTests

    Private Shared Function Registrar(ByVal Nit As String, ByVal RazonSocial As String, ByVal Telefonos As String) As Clientes
        Dim Cliente As New Clientes With {.Nit = Nit, .RazonSocial = RazonSocial, .Telefonos = Telefonos, .PlazoCredito = 30,
            .Descuento = 2.5D, .Activo = True, .RegimenSimplificado = "S", .FechaNacimiento = #3/15/1980#, .FechaCreacion = #1/10/2024#}
        Cliente.Insertar()
        Return Cliente
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaClientes()
        Registrar("CL1", "Almacenes Exito", "6045550001")
        Registrar("CL2", "Almacenes La 14", "6025550002")
        Dim Cliente As New Clientes
        Assert.True(Cliente.ValidarExistencia("CL2"))
        Assert.False(Cliente.ValidarExistencia("CL9"))

        Cliente.CargarCliente("CL1")
        Assert.Equal(2.5D, Cliente.Descuento)
        Cliente.Telefono2 = "3005550003"
        Cliente.PlazoCredito = 60
        Cliente.Modificar("CL1")
        Dim Cargado As New Clientes
        Cargado.CargarCliente("CL1")
        Assert.Equal("Almacenes Exito", Cargado.RazonSocial)
        Assert.Equal("3005550003", Cargado.Telefono2)
        Assert.Equal(60, Cargado.PlazoCredito)
        Assert.True(Cargado.Activo)
        Assert.Equal("S", Cargado.RegimenSimplificado)
        Assert.Equal(#3/15/1980#, Cargado.FechaNacimiento)

        Assert.Equal(2, Cliente.ListarPorNombre("Almacenes").Rows.Count)
        ' The longer prefix fits only the second client's name, so it is the first row returned.
        Assert.Equal("CL2", Cliente.ListarPorLetra("Almacenes La").Rows(0)("Nit"))
        ' Nit search matches anywhere in the Nit: 'L1' finds CL1 but not CL2.
        Assert.Equal(1, Cliente.ListarPorNit("L1").Rows.Count)
        Assert.Equal(0, Cliente.ListarPorNit("ZZ").Rows.Count)

        Cliente.Eliminar("CL1")
        Cliente.Eliminar("CL2")
        Assert.False(Cliente.ValidarExistencia("CL1"))
        Assert.Equal(0, Cliente.ListarPorNombre("Almacenes").Rows.Count)
    End Sub

    <Fact>
    Public Sub ElTelefonoSeBuscaPorSuPrincipioYSoloEnElPrimero()
        Dim Cliente As Clientes = Registrar("CL3", "Ferreteria Central", "6045557777")
        Cliente.Telefono2 = "5557770000"
        Cliente.Modificar("CL3")
        Registrar("CL4", "Drogueria Central", "5557771111")
        Try
            ' Only the first phone is searched, and only from its start. CL3's first phone holds
            ' 555777 in the middle and its second phone starts with it, yet only CL4 is found.
            Dim Hallados As DataTable = Cliente.ListarPorTelefono("555777")
            Assert.Equal(1, Hallados.Rows.Count)
            Assert.Equal("CL4", Hallados.Rows(0)("Nit"))
        Finally
            Cliente.Eliminar("CL3")
            Cliente.Eliminar("CL4")
        End Try
    End Sub

End Class
