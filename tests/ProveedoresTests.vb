''' <summary>
''' Tests the supplier class: insert, load, modify, search and delete, plus how the supplier type
''' and rating are stored. Registrar saves a supplier with fixed contact, credit and date fields and
''' returns the saved object. Each test then loads the record into a fresh instance and compares the
''' fields.
''' </summary>
<Collection("BaseDatos")>
Public Class ProveedoresTests

    Private Shared Function Registrar(ByVal Nit As String, ByVal RazonSocial As String, ByVal Tipo As Decimal, ByVal Calificacion As Decimal) As Proveedores
        Dim Proveedor As New Proveedores With {.Nit = Nit, .RazonSocial = RazonSocial, .TipoProveedor = Tipo, .Calificacion = Calificacion,
            .Contacto = "Gerencia", .OtroContacto = "Compras", .Localizacion = "Centro", .PlazoCredito = 30, .ProntoPago = 1.5D,
            .FechaNacimiento = #6/1/1995#}
        Proveedor.Insertar()
        Return Proveedor
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaProveedores()
        Registrar("PV1", "Hilos Medellin Ltda", 1, 1)
        Registrar("PV2", "Botones del Sur Ltda", 1, 1)
        Dim Proveedor As New Proveedores
        Assert.True(Proveedor.ValidarExistencia("PV1"))
        Assert.False(Proveedor.ValidarExistencia("PV9"))

        ' Only the address, credit term, contact, type and rating change. The reload checks that
        ' the business name, prompt-payment discount and other contact keep their inserted values.
        Proveedor.CargarProveedor("PV2")
        Proveedor.Direccion = "Carrera 50 # 10-12"
        Proveedor.PlazoCredito = 45
        Proveedor.Contacto = "Tesoreria"
        Proveedor.TipoProveedor = 2
        Proveedor.Calificacion = 2
        Proveedor.Modificar("PV2")
        Dim Cargado As New Proveedores
        Cargado.CargarProveedor("PV2")
        Assert.Equal("Botones del Sur Ltda", Cargado.RazonSocial)
        Assert.Equal("Carrera 50 # 10-12", Cargado.Direccion)
        Assert.Equal(45, Cargado.PlazoCredito)
        Assert.Equal(1.5D, Cargado.ProntoPago)
        Assert.Equal("Compras", Cargado.OtroContacto)
        Assert.Equal("Tesoreria", Cargado.Contacto)
        Assert.Equal(2D, Cargado.TipoProveedor)
        Assert.Equal(2D, Cargado.Calificacion)

        ' ListarPorLetra matches the start of the business name, and ListarPorNit matches a
        ' fragment inside the Nit (V1 in PV1). An unknown fragment returns no rows.
        Assert.Equal(2, Proveedor.ListarPorNombre("Ltda").Rows.Count)
        Assert.Equal("PV2", Proveedor.ListarPorLetra("Bot").Rows(0)("NIT"))
        Assert.Equal(1, Proveedor.ListarPorNit("V1").Rows.Count)
        Assert.Equal(0, Proveedor.ListarPorNit("ZZ").Rows.Count)

        Proveedor.Eliminar("PV1")
        Proveedor.Eliminar("PV2")
        Assert.False(Proveedor.ValidarExistencia("PV2"))
        Assert.Equal(0, Proveedor.ListarPorNombre("Ltda").Rows.Count)
    End Sub

    <Fact>
    Public Sub ElTipoVuelveYLaCalificacionSoloSeGuardaSiEsUnoODos()
        Registrar("PV3", "Tintes Andinos", 2, 2)
        ' A rating of 5 is not 1 or 2, so it reads back as 0 while its type 2 is kept; PV3's
        ' rating of 2 is kept.
        Registrar("PV4", "Cremalleras SAS", 2, 5)
        Try
            Dim Proveedor As New Proveedores
            Proveedor.CargarProveedor("PV3")
            Assert.Equal(2D, Proveedor.TipoProveedor)
            Assert.Equal(2D, Proveedor.Calificacion)
            Assert.Equal("Gerencia", Proveedor.Contacto)
            Assert.Equal("Centro", Proveedor.Localizacion)
            Dim Otro As New Proveedores
            Otro.CargarProveedor("PV4")
            Assert.Equal(2D, Otro.TipoProveedor)
            Assert.Equal(0D, Otro.Calificacion)
        Finally
            Call New Proveedores().Eliminar("PV3")
            Call New Proveedores().Eliminar("PV4")
        End Try
    End Sub

End Class
