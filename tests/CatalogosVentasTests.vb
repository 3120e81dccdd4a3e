' The sales-side catalogues: salespeople, payment terms, deliveries, places and restaurant zones.
<Collection("BaseDatos")>
Public Class CatalogosVentasTests

    <Fact>
    Public Sub Vendedores()
        ' VTV1 fills the optional fields, including an empty Sector. VTV2 below gets only its
        ' code, name and the two dates.
        Dim Vendedor As New Vendedores With {.Codigo = "VTV1", .Nombre = "Vendedor VT Ana", .Cedula = "52000111", .FechaIngreso = #2/1/2020#,
            .FechaNacimiento = #5/17/1990#, .Comision = 3.5D, .Recaudo0 = 2D, .Recaudo30 = 1.5D, .Recaudo60 = 1D, .Recaudo90 = 0.5D,
            .Email = "ana@example.com", .Cargo = "Asesora", .Sexo = "F", .Categoria = "A", .Sector = ""}
        Vendedor.Insertar()
        Call New Vendedores With {.Codigo = "VTV2", .Nombre = "Vendedor VT Luis", .FechaIngreso = #1/1/2021#, .FechaNacimiento = #1/1/1985#}.Insertar()
        Dim Cargado As New Vendedores
        ' Loading first fills every stored field, so only Comision and Celular change when
        ' Modificar saves.
        Cargado.CargarVendedor("VTV1")
        Cargado.Comision = 4D
        Cargado.Celular = "3001234567"
        Cargado.Modificar("VTV1")
        Dim Releido As New Vendedores
        Releido.CargarVendedor("VTV1")
        Assert.Equal(4D, Releido.Comision)
        Assert.Equal("3001234567", Releido.Celular)
        ' Recaudo30, Recaudo90, FechaNacimiento and Cargo come only from the insert, so matching
        ' values show Modificar kept what Cargar read.
        Assert.Equal(1.5D, Releido.Recaudo30)
        Assert.Equal(0.5D, Releido.Recaudo90)
        Assert.Equal(#5/17/1990#, Releido.FechaNacimiento)
        Assert.Equal("Asesora", Releido.Cargo)
        ' Only "Vendedor VT Luis" begins with "Vendedor VT L".
        Assert.Equal("VTV2", Vendedor.ListarPorLetra("Vendedor VT L").Rows(0)("CODIGO"))
        Assert.Equal(2, Vendedor.ListarPorNombre("Vendedor VT").Rows.Count)
        Vendedor.Eliminar("VTV1")
        Vendedor.Eliminar("VTV2")
        Assert.False(Vendedor.ValidarExistencia("VTV1"))
        ' After both deletes, the partial code VTV matches nothing.
        Assert.Equal(0, Vendedor.ListarPorCodigo("VTV").Rows.Count)
    End Sub

    <Fact>
    Public Sub FormasDePagoYDomicilios()
        ' Dias is 0 for the cash form and 30 for the credit form; 8 then checks that a changed day
        ' count is saved.
        Dim Forma As New FormasPagos With {.Codigo = "VTF1", .Nombre = "Forma VT contado", .Dias = 0}
        Forma.Insertar()
        Call New FormasPagos With {.Codigo = "VTF2", .Nombre = "Forma VT credito", .Dias = 30}.Insertar()
        Forma.Dias = 8
        Forma.Modificar("VTF1")
        Dim Domicilio As New Domicilios With {.Codigo = "VTD1", .Nombre = "Domicilio VT norte", .Valor = 3500D}
        Domicilio.Insertar()
        Call New Domicilios With {.Codigo = "VTD2", .Nombre = "Domicilio VT sur", .Valor = 4000D}.Insertar()
        ' Valor is Decimal and is changed from 3500 to 5000 on the insert instance.
        Domicilio.Valor = 5000D
        Domicilio.Modificar("VTD1")

        Dim FormaCargada As New FormasPagos
        FormaCargada.CargarFormaPago("VTF1")
        Assert.Equal(8, FormaCargada.Dias)
        ' Only "Forma VT credito" begins with "Forma VT cr".
        Assert.Equal("VTF2", Forma.ListarPorLetra("Forma VT cr").Rows(0)("CODIGO"))
        Dim DomicilioCargado As New Domicilios
        DomicilioCargado.CargarDomicilio("VTD1")
        Assert.Equal(5000D, DomicilioCargado.Valor)
        Assert.Equal(2, Domicilio.ListarPorNombre("Domicilio VT").Rows.Count)

        For Each Codigo As String In {"VTF1", "VTF2"}
            Forma.Eliminar(Codigo)
            ' Replace turns VTF1 into VTD1 and VTF2 into VTD2, so one loop clears both catalogues.
            Domicilio.Eliminar(Codigo.Replace("F", "D"))
        Next
        Assert.False(Forma.ValidarExistencia("VTF1"))
        Assert.False(Domicilio.ValidarExistencia("VTD2"))
        Assert.Equal(0, Forma.ListarPorCodigo("VTF").Rows.Count)
    End Sub

    <Fact>
    Public Sub SexosYZonasDeRestaurante()
        Dim Sexo As New Sexos With {.Codigo = "VTS1", .Nombre = "VT Femenino"}
        Sexo.Insertar()
        Call New Sexos With {.Codigo = "VTS2", .Nombre = "VT Masculino"}.Insertar()
        Sexo.Nombre = "VT Mujer"
        Sexo.Modificar("VTS1")
        Dim Zona As New ZonasRestaurantes With {.Codigo = "VTZ1", .Nombre = "Zona VT terraza", .Orden = 2}
        Zona.Insertar()
        Call New ZonasRestaurantes With {.Codigo = "VTZ2", .Nombre = "Zona VT salon", .Orden = 1}.Insertar()
        Zona.Orden = 3
        Zona.Modificar("VTZ1")

        Dim SexoCargado As New Sexos
        SexoCargado.CargarSexo("VTS1")
        Assert.Equal("VT Mujer", SexoCargado.Nombre)
        ' After the rename, "VT Mujer" and "VT Masculino" both match "VT M". VTS2 is expected
        ' first, which fits name order, Ma before Mu, but not code order.
        Assert.Equal("VTS2", Sexo.ListarPorNombre("VT M").Rows(0)("CODIGO"))
        Dim ZonaCargada As New ZonasRestaurantes
        ZonaCargada.CargarGrupo("VTZ1")
        Assert.Equal(3, ZonaCargada.Orden)
        ' Both zones match. VTZ2 is expected first, which its name ("salon" before "terraza") and
        ' its lower Orden (1 against 3) both give.
        Assert.Equal("VTZ2", Zona.ListarPorLetra("Zona VT").Rows(0)("CODIGO"))

        For Each Codigo As String In {"VTS1", "VTS2"}
            Sexo.Eliminar(Codigo)
            ' Replace turns VTS1 into VTZ1 and VTS2 into VTZ2.
            Zona.Eliminar(Codigo.Replace("S", "Z"))
        Next
        Assert.False(Sexo.ValidarExistencia("VTS1"))
        Assert.False(Zona.ValidarExistencia("VTZ2"))
        ' After both deletes, the partial code VTS matches nothing.
        Assert.Equal(0, Sexo.ListarPorCodigo("VTS").Rows.Count)
    End Sub

    <Fact>
    Public Sub LocalidadesDaneYSucursales()
        ' VT05001 gets all the department and municipality fields, while VT05088 below gets only
        ' the department code and municipality name.
        Dim Localidad As New LocalidadesDANE With {.CODIGO = "VT05001", .CODIGODEPARTAMENTO = "05", .NOMBREDEPARTAMENTO = "Antioquia",
            .CODIGOMUNICIPIO = "001", .NOMBREMUNICIPIO = "VT Medellin"}
        Localidad.Insertar()
        Call New LocalidadesDANE With {.CODIGO = "VT05088", .CODIGODEPARTAMENTO = "05", .NOMBREMUNICIPIO = "VT Bello"}.Insertar()
        ' Modificar writes the code too, so a locality can be moved to another code.
        Localidad.CODIGO = "VT05002"
        Localidad.NOMBREMUNICIPIO = "VT Abejorral"
        Localidad.CODIGOMUNICIPIO = "002"
        ' The old code is passed to find the row, and the new CODIGO is written into it.
        Localidad.Modificar("VT05001")
        ' After the move, the old code no longer exists.
        Assert.False(Localidad.ValidarExistencia("VT05001"))
        Dim Cargada As New LocalidadesDANE
        Cargada.Cargar("VT05002")
        Assert.Equal("VT Abejorral", Cargada.NOMBREMUNICIPIO)
        ' NOMBREDEPARTAMENTO was set only at insert, so it must survive the change of code.
        Assert.Equal("Antioquia", Cargada.NOMBREDEPARTAMENTO)
        ' VT05088 is expected second. Both name order (Abejorral before Bello) and code order
        ' (VT05002 before VT05088) give this.
        Assert.Equal("VT05088", Localidad.ListarPorNombre("VT ").Rows(1)("CODIGO"))

        ' CodLocalidad points at the locality's new code, VT05002, not the one it was inserted
        ' with.
        Dim Sucursal As New Sucursales With {.Codigo = "VTU1", .Nombre = "Sucursal VT centro", .CodLocalidad = "VT05002"}
        Sucursal.Insertar()
        Call New Sucursales With {.Codigo = "VTU2", .Nombre = "Sucursal VT bello", .CodLocalidad = "VT05088"}.Insertar()
        Sucursal.Nombre = "Sucursal VT poblado"
        Sucursal.Modificar("VTU1")
        Dim SucursalCargada As New Sucursales
        SucursalCargada.CargarZona("VTU1")
        Assert.Equal("Sucursal VT poblado", SucursalCargada.Nombre)
        ' The stored CodLocalidad comes back in the CODIGOLOCALIDAD column.
        Assert.Equal("VT05002", Sucursal.ListarPorCodigo("VTU1").Rows(0)("CODIGOLOCALIDAD"))
        ' Only "Sucursal VT bello" begins with "Sucursal VT b".
        Assert.Equal("VTU2", Sucursal.ListarPorLetra("Sucursal VT b").Rows(0)("CODIGO"))

        ' The branches are deleted before the localities their CodLocalidad names.
        Sucursal.Eliminar("VTU1")
        Sucursal.Eliminar("VTU2")
        Localidad.Eliminar("VT05002")
        Localidad.Eliminar("VT05088")
        Assert.False(Sucursal.ValidarExistencia("VTU1"))
        Assert.Equal(0, Sucursal.ListarPorNombre("Sucursal VT").Rows.Count)
        ' Both localities are gone, so the partial code VT05 matches nothing.
        Assert.Equal(0, Localidad.ListarPorCodigo("VT05").Rows.Count)
    End Sub

End Class
