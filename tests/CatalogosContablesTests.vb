' The accounting catalogues: cost centres, voucher types and the four levels of the chart of accounts.
<Collection("BaseDatos")>
Public Class CatalogosContablesTests

    <Fact>
    Public Sub CentrosCostos()
        ' CTC1 gets every account field, while CTC2 gets only code, name and type; the name search
        ' below still finds both.
        Dim Centro As New CentrosCostos With {.Codigo = "CTC1", .Nombre = "Centro CT ventas", .Tipo = 1, .Ventas = "4135", .Compras = "6135",
            .Inventarios = "1435", .CostoMercancia = "6135", .Traslados = "1435", .CuentaAjusteCMV = "6135"}
        Centro.Insertar()
        Call New CentrosCostos With {.Codigo = "CTC2", .Nombre = "Centro CT admin", .Tipo = 2}.Insertar()
        Dim Cargado As New CentrosCostos
        ' Loading first fills the accounts set at insert, so the Ventas and CuentaAjusteCMV checks
        ' show Modificar kept them.
        Cargado.CargarCentroCosto("CTC1")
        Cargado.Tipo = 3
        Cargado.Remisiones = "1465"
        Cargado.Modificar("CTC1")
        Dim Releido As New CentrosCostos
        Releido.CargarCentroCosto("CTC1")
        Assert.Equal(3, Releido.Tipo)
        Assert.Equal("1465", Releido.Remisiones)
        Assert.Equal("4135", Releido.Ventas)
        Assert.Equal("6135", Releido.CuentaAjusteCMV)
        ' Only CTC2's name, "Centro CT admin", matches "Centro CT a".
        Assert.Equal("CTC2", Centro.ListarPorLetra("Centro CT a").Rows(0)("CODIGO"))
        Assert.Equal(2, Centro.ListarPorNombre("Centro CT").Rows.Count)
        Centro.Eliminar("CTC1")
        Centro.Eliminar("CTC2")
        Assert.False(Centro.ValidarExistencia("CTC1"))
        ' After both deletes, no code matching CTC is left.
        Assert.Equal(0, Centro.ListarPorCodigo("CTC").Rows.Count)
    End Sub

    <Fact>
    Public Sub Comprobantes()
        Dim Comprobante As New Comprobantes With {.Codigo = "CTV1", .Nombre = "Comprobante CT egreso", .Identificador = "CE"}
        Comprobante.Insertar()
        Call New Comprobantes With {.Codigo = "CTV2", .Nombre = "Comprobante CT ingreso", .Identificador = "CI"}.Insertar()
        ' The insert instance is saved again, so its Nombre is still the one it was created with.
        Comprobante.Identificador = "EG"
        Comprobante.Modificar("CTV1")
        Dim Cargado As New Comprobantes
        Cargado.CargarComprobante("CTV1")
        Assert.Equal("EG", Cargado.Identificador)
        Assert.Equal("Comprobante CT egreso", Cargado.Nombre)
        Assert.Equal("CTV2", Comprobante.ListarPorLetra("Comprobante CT i").Rows(0)("CODIGO"))
        ' The code search is partial, so CTV matches both CTV1 and CTV2.
        Assert.Equal(2, Comprobante.ListarPorCodigo("CTV").Rows.Count)
        Comprobante.Eliminar("CTV1")
        Comprobante.Eliminar("CTV2")
        Assert.False(Comprobante.ValidarExistencia("CTV2"))
        ' With both rows gone, the name search that matched both now finds none.
        Assert.Equal(0, Comprobante.ListarPorNombre("Comprobante CT").Rows.Count)
    End Sub

    <Fact>
    Public Sub ClasesGruposYCuentasDelPuc()
        Dim Clase As New PucClases With {.Codigo = "CT1", .Nombre = "CT Activo"}
        Clase.Insertar()
        Call New PucClases With {.Codigo = "CT2", .Nombre = "CT Pasivo"}.Insertar()
        Clase.Nombre = "CT Activos"
        Clase.Modificar("CT1")
        ' Class, group and account each use their own object type and are saved separately.
        Dim Grupo As New PucGrupos With {.Codigo = "CT11", .Nombre = "CT Disponible"}
        Grupo.Insertar()
        Call New PucGrupos With {.Codigo = "CT21", .Nombre = "CT Obligaciones"}.Insertar()
        Grupo.Nombre = "CT Efectivo"
        Grupo.Modificar("CT11")
        Dim Cuenta As New PucCuentas With {.Codigo = "CT1105", .Nombre = "CT Caja"}
        Cuenta.Insertar()
        Call New PucCuentas With {.Codigo = "CT1110", .Nombre = "CT Bancos"}.Insertar()
        Cuenta.Nombre = "CT Caja general"
        Cuenta.Modificar("CT1105")

        Dim ClaseCargada As New PucClases
        ClaseCargada.CargarClase("CT1")
        Assert.Equal("CT Activos", ClaseCargada.Nombre)
        Dim GrupoCargado As New PucGrupos
        GrupoCargado.CargarGrupo("CT11")
        Assert.Equal("CT Efectivo", GrupoCargado.Nombre)
        Dim CuentaCargada As New PucCuentas
        CuentaCargada.CargarCuenta("CT1105")
        Assert.Equal("CT Caja general", CuentaCargada.Nombre)
        Assert.Equal("CT2", Clase.ListarPorLetra("CT P").Rows(0)("CODIGO"))
        Assert.Equal(2, Grupo.ListarPorNombre("CT ").Rows.Count)
        ' CT1110 is expected first although its code sorts after CT1105. This fits ordering by
        ' name, because "CT Bancos" comes before "CT Caja general".
        Assert.Equal("CT1110", Cuenta.ListarPorNombre("CT ").Rows(0)("CODIGO"))
        ' CT11 is the start of both CT1105 and CT1110, so both accounts match.
        Assert.Equal(2, Cuenta.ListarPorCodigo("CT11").Rows.Count)

        Clase.Eliminar("CT1")
        Clase.Eliminar("CT2")
        Grupo.Eliminar("CT11")
        Grupo.Eliminar("CT21")
        Cuenta.Eliminar("CT1105")
        Cuenta.Eliminar("CT1110")
        Assert.False(Clase.ValidarExistencia("CT1"))
        Assert.False(Grupo.ValidarExistencia("CT21"))
        Assert.False(Cuenta.ValidarExistencia("CT1105"))
        ' After both deletes, no account name matches "CT ".
        Assert.Equal(0, Cuenta.ListarPorLetra("CT ").Rows.Count)
    End Sub

    <Fact>
    Public Sub SubCuentasGuardanElNombreEnDenominacion()
        ' The code carries the CT prefix, while Clase, Grupo and Cuenta hold plain parent codes.
        Dim SubCuenta As New PucSubCuentas With {.Codigo = "CT110505", .Nombre = "CT Caja menor", .Clase = "1", .Grupo = "11", .Cuenta = "1105"}
        SubCuenta.Insertar()
        Call New PucSubCuentas With {.Codigo = "CT111005", .Nombre = "CT Bancos nacionales", .Clase = "1", .Grupo = "11", .Cuenta = "1110"}.Insertar()
        SubCuenta.Nombre = "CT Caja menor oficina"
        SubCuenta.Cuenta = "1106"
        ' Only Nombre and Cuenta change; the Grupo check below shows the value from insert stays.
        SubCuenta.Modificar("CT110505")
        Dim Cargada As New PucSubCuentas
        Cargada.CargarSubCuenta("CT110505")
        Assert.Equal("CT Caja menor oficina", Cargada.Nombre)
        Assert.Equal("1106", Cargada.Cuenta)
        Assert.Equal("11", Cargada.Grupo)
        ' The partial code CT1110 finds CT111005, and its name comes back in the DENOMINACION
        ' column.
        Assert.Equal("CT Bancos nacionales", SubCuenta.ListarPorCodigo("CT1110").Rows(0)("DENOMINACION"))
        ' Both name searches are contains matches ordered by code.
        Assert.Equal("CT110505", SubCuenta.ListarPorNombre("CT ").Rows(0)("CODIGO"))
        ' Only "CT Bancos nacionales" contains "nacional".
        Assert.Equal(1, SubCuenta.ListarPorLetra("nacional").Rows.Count)
        SubCuenta.Eliminar("CT110505")
        SubCuenta.Eliminar("CT111005")
        Assert.False(SubCuenta.ValidarExistencia("CT111005"))
        ' Both deletes leave nothing matching "CT ".
        Assert.Equal(0, SubCuenta.ListarPorNombre("CT ").Rows.Count)
    End Sub

End Class
