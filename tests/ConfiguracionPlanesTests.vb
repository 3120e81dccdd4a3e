' The settings of layaway (plan separe) and credit plans.
<Collection("BaseDatos")>
Public Class ConfiguracionPlanesTests

    ''' <summary>Layaway settings are never deleted, so this uses Ids of its own.</summary>
    <Fact>
    Public Sub ConfiguraPlanSeparePorId()
        ' Modificar and ValidarExistencia take the Id as a string, while CargarEncabezado and
        ' ListarPorNumero take a number.
        Dim Configuracion As New ConfiguracionPlanSepare With {.Id = 4401, .CuentaBanco = "111005", .CuentaContable = "2805", .Vendedor = "PLV1"}
        Configuracion.Insertar()
        Call New ConfiguracionPlanSepare With {.Id = 4402, .CuentaBanco = "111010", .CuentaContable = "2805", .Vendedor = "PLV2"}.Insertar()
        Configuracion.CuentaContable = "280505"
        Configuracion.Modificar("4401")
        Dim Cargada As New ConfiguracionPlanSepare
        Cargada.CargarEncabezado(4401)
        Assert.Equal(4401, Cargada.Id)
        Assert.Equal("280505", Cargada.CuentaContable)
        Assert.Equal("111005", Cargada.CuentaBanco)
        ' The number search matches partial Ids: 440 finds both 4401 and 4402.
        Assert.Equal(2, Configuracion.ListarPorNumero(440).Rows.Count)
        ' ListarPorNit searches the salesperson field, and PLV2 belongs only to 4402.
        Assert.Equal(4402, Configuracion.ListarPorNit("PLV2").Rows(0)("Id"))
        Assert.True(Configuracion.ValidarExistencia("4402"))
        Assert.False(Configuracion.ValidarExistencia("4409"))
        ' Only a lower bound is checked, because these rows are kept and others may exist.
        Assert.True(Configuracion.ListarTodos().Rows.Count >= 2)
    End Sub

    <Fact>
    Public Sub ConfiguraPlanesDeCredito()
        Dim Plan As New ConfiguracionPlanCredito With {.Codigo = "4411", .Nombre = "Plan PL seis meses", .Interes = 1.8D, .InteresMora = 2.5D,
            .CuentaBanco = "111005", .CuentaContable = "130505", .Vendedor = "PLV1", .Meses = 6D}
        Plan.Insertar()
        ' The second plan sets no accounts and uses salesperson PLV0, which sorts before PLV1 in
        ' the name search below.
        Call New ConfiguracionPlanCredito With {.Codigo = "4412", .Nombre = "Plan PL doce meses", .Interes = 2D, .Vendedor = "PLV0", .Meses = 12D}.Insertar()
        Dim Cargado As New ConfiguracionPlanCredito
        Cargado.CargarEncabezado("4411")
        Assert.Equal(2.5D, Cargado.InteresMora)
        Assert.Equal(6D, Cargado.Meses)
        ' Modificar also writes Codigo, so the plan can take a new code.
        Cargado.Codigo = "4413"
        Cargado.Interes = 1.5D
        Cargado.Modificar("4411")
        Assert.False(Plan.ValidarExistencia("4411"))
        Dim Movido As New ConfiguracionPlanCredito
        ' Loading by the new code shows that untouched fields, such as the accounting account,
        ' moved with the plan.
        Movido.CargarEncabezado("4413")
        Assert.Equal(1.5D, Movido.Interes)
        Assert.Equal("130505", Movido.CuentaContable)
        ' The code search matches 441 inside both 4412 and 4413, so both plans are listed after
        ' the move.
        Assert.Equal(2, Plan.ListarPorNumero(441).Rows.Count)
        ' Name searches are ordered by salesperson.
        Assert.Equal("4412", Plan.ListarPorNombre("Plan PL").Rows(0)("Codigo"))
        ' Both plans are deleted by their current codes, so the 441 search ends empty.
        Plan.Eliminar("4412")
        Plan.Eliminar("4413")
        Assert.False(Plan.ValidarExistencia("4413"))
        Assert.Equal(0, Plan.ListarPorNumero(441).Rows.Count)
    End Sub

End Class
