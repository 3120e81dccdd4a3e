' The inventory catalogues: each registers two rows, changes one, loads it back, searches and deletes.
<Collection("BaseDatos")>
Public Class CatalogosInventarioTests

    <Fact>
    Public Sub Bodegas()
        ' Each code starts with IVB so the code search at the end counts only this test's rows.
        Dim Bodega As New Bodegas With {.Codigo = "IVB1", .Nombre = "Bodega IV Norte", .CuentaContable = "1435"}
        Bodega.Insertar()
        Call New Bodegas With {.Codigo = "IVB2", .Nombre = "Bodega IV Sur", .CuentaContable = "1435"}.Insertar()
        Bodega.Nombre = "Bodega IV Centro"
        Bodega.CuentaContable = "143505"
        ' Modificar is given the code, and the instance holds the new Nombre and CuentaContable.
        Bodega.Modificar("IVB1")
        Dim Cargada As New Bodegas
        Cargada.CargarBodega("IVB1")
        Assert.Equal("Bodega IV Centro", Cargada.Nombre)
        Assert.Equal("143505", Cargada.CuentaContable)
        Assert.Equal(2, Bodega.ListarPorNombre("Bodega IV").Rows.Count)
        ' Only "Bodega IV Sur" matches "Bodega IV S", because IVB1 was renamed "Bodega IV Centro".
        Assert.Equal("IVB2", Bodega.ListarPorLetra("Bodega IV S").Rows(0)("CODIGO"))
        ' ListarPorLetra here matches from the start of the name: "IV" sits inside both names but
        ' begins neither, so no rows come back.
        Assert.Equal(0, Bodega.ListarPorLetra("IV").Rows.Count)
        ' This is checked as at least two rather than exactly two, so rows from outside this test
        ' do not break it.
        Assert.True(Bodega.ListarTodos().Rows.Count >= 2)
        Bodega.Eliminar("IVB1")
        Bodega.Eliminar("IVB2")
        Assert.False(Bodega.ValidarExistencia("IVB1"))
        ' After both deletes, the partial code IVB matches nothing.
        Assert.Equal(0, Bodega.ListarPorCodigo("IVB").Rows.Count)
    End Sub

    <Fact>
    Public Sub AsignacionesYFiguras()
        ' Porcentaje is Decimal; 12.5 and then 15.25 check that two decimal places survive
        ' storage.
        Dim Asignacion As New Asignaciones With {.Codigo = "IVA1", .Nombre = "Asignacion IV uno", .Porcentaje = 12.5D}
        Asignacion.Insertar()
        Call New Asignaciones With {.Codigo = "IVA2", .Nombre = "Asignacion IV dos", .Porcentaje = 3D}.Insertar()
        Asignacion.Porcentaje = 15.25D
        Asignacion.Modificar("IVA1")
        Dim Cargada As New Asignaciones
        Cargada.CargarAsignacion("IVA1")
        Assert.Equal(15.25D, Cargada.Porcentaje)
        ' The partial code IVA matches both assignments.
        Assert.Equal(2, Asignacion.ListarPorCodigo("IVA").Rows.Count)
        ' Only "Asignacion IV dos" begins with "Asignacion IV d".
        Assert.Equal("IVA2", Asignacion.ListarPorLetra("Asignacion IV d").Rows(0)("CODIGO"))

        Dim Figura As New Figuras With {.Codigo = "IVF1", .Nombre = "Figura IV circulo", .Porcentaje = 5D}
        Figura.Insertar()
        Call New Figuras With {.Codigo = "IVF2", .Nombre = "Figura IV cuadro", .Porcentaje = 7D}.Insertar()
        Figura.Nombre = "Figura IV ovalo"
        ' Only Nombre changes, so the reloaded Porcentaje must still be the 5 set at insert.
        Figura.Modificar("IVF1")
        Dim Cargadas As New Figuras
        Cargadas.CargarFigura("IVF1")
        Assert.Equal("Figura IV ovalo", Cargadas.Nombre)
        Assert.Equal(5D, Cargadas.Porcentaje)
        ' IVF2 is expected first although its code sorts after IVF1. This fits ordering by name:
        ' after the rename, "cuadro" comes before "ovalo".
        Assert.Equal("IVF2", Figura.ListarPorNombre("Figura IV").Rows(0)("CODIGO"))

        For Each Codigo As String In {"IVA1", "IVA2"}
            Asignacion.Eliminar(Codigo)
            ' Replace turns IVA1 into IVF1 and IVA2 into IVF2, so one loop deletes the rows of
            ' both catalogues.
            Figura.Eliminar(Codigo.Replace("A", "F"))
        Next
        Assert.False(Asignacion.ValidarExistencia("IVA2"))
        ' The loop removed both figures, so the partial code IVF finds none.
        Assert.Equal(0, Figura.ListarPorCodigo("IVF").Rows.Count)
    End Sub

    <Fact>
    Public Sub ColoresYLineas()
        ' Colors hold an assignment code as plain text; both colors start with IVA1.
        Dim Color As New Colores With {.Codigo = "IVC1", .Nombre = "IV Rojo", .Asignacion = "IVA1"}
        Color.Insertar()
        Call New Colores With {.Codigo = "IVC2", .Nombre = "IV Azul", .Asignacion = "IVA1"}.Insertar()
        Color.Asignacion = "IVA2"
        ' Only the assignment moves to IVA2, and the reload below confirms it.
        Color.Modificar("IVC1")
        Dim Cargado As New Colores
        Cargado.CargarColores("IVC1")
        Assert.Equal("IVA2", Cargado.Asignacion)
        ' IVC2 is expected first, which fits name order, "IV Azul" before "IV Rojo", but not code
        ' order.
        Assert.Equal("IVC2", Color.ListarPorNombre("IV ").Rows(0)("CODIGO"))

        Dim Linea As New Lineas With {.Codigo = "IVL1", .Nombre = "Linea IV hogar"}
        Linea.Insertar()
        Call New Lineas With {.Codigo = "IVL2", .Nombre = "Linea IV oficina"}.Insertar()
        Linea.Nombre = "Linea IV cocina"
        Linea.Modificar("IVL1")
        Dim Cargada As New Lineas
        Cargada.CargarLinea("IVL1")
        Assert.Equal("Linea IV cocina", Cargada.Nombre)
        ' Only "Linea IV oficina" begins with "Linea IV o", because IVL1 is now "Linea IV cocina".
        Assert.Equal(1, Linea.ListarPorLetra("Linea IV o").Rows.Count)

        Color.Eliminar("IVC1")
        Color.Eliminar("IVC2")
        Linea.Eliminar("IVL1")
        Linea.Eliminar("IVL2")
        Assert.False(Color.ValidarExistencia("IVC1"))
        Assert.False(Linea.ValidarExistencia("IVL2"))
        ' After both deletes, the partial code IVL matches nothing.
        Assert.Equal(0, Linea.ListarPorCodigo("IVL").Rows.Count)
    End Sub

    <Fact>
    Public Sub DepartamentosGruposYSubGrupos()
        Dim Departamento As New Departamentos With {.Codigo = "IVD1", .Nombre = "Depto IV aseo"}
        Departamento.Insertar()
        Call New Departamentos With {.Codigo = "IVD2", .Nombre = "Depto IV papeleria"}.Insertar()
        Departamento.Nombre = "Depto IV limpieza"
        Departamento.Modificar("IVD1")
        ' One group is inserted, and then Orden and TarifaIva are changed on the same instance and
        ' saved.
        Dim Grupo As New Grupos With {.Codigo = "IVG1", .Nombre = "Grupo IV", .TarifaIva = "19", .Retencion = "RF", .ReteIca = "ICA", .Orden = 2}
        Grupo.Insertar()
        Grupo.Orden = 5
        Grupo.TarifaIva = "5"
        Grupo.Modificar("IVG1")
        ' Subgroups refer to their department and group by code; IVS2 is inserted without a
        ' CentroCosto.
        Dim SubGrupo As New SubGrupos With {.Codigo = "IVS1", .Nombre = "SubGrupo IV jabones", .Departamento = "IVD1", .Grupo = "IVG1", .CentroCosto = "CC1"}
        SubGrupo.Insertar()
        Call New SubGrupos With {.Codigo = "IVS2", .Nombre = "SubGrupo IV cuadernos", .Departamento = "IVD2", .Grupo = "IVG1"}.Insertar()
        SubGrupo.CentroCosto = "CC2"
        SubGrupo.Modificar("IVS1")

        Dim Depto As New Departamentos
        Depto.CargarDepartamento("IVD1")
        Assert.Equal("Depto IV limpieza", Depto.Nombre)
        Assert.Equal(2, Departamento.ListarPorNombre("Depto IV").Rows.Count)
        Dim Cargado As New Grupos
        Cargado.CargarGrupo("IVG1")
        Assert.Equal(5, Cargado.Orden)
        Assert.Equal("5", Cargado.TarifaIva)
        ' ReteIca was set only at insert, so it shows Modificar kept the other fields.
        Assert.Equal("ICA", Cargado.ReteIca)
        Dim Sub1 As New SubGrupos
        Sub1.CargarSubGrupo("IVS1")
        Assert.Equal("CC2", Sub1.CentroCosto)
        ' Only CentroCosto was changed, so the department code set at insert must remain.
        Assert.Equal("IVD1", Sub1.Departamento)
        ' Only IVS2, "SubGrupo IV cuadernos", begins with "SubGrupo IV c".
        Assert.Equal("IVS2", SubGrupo.ListarPorLetra("SubGrupo IV c").Rows(0)("CODIGO"))
        Assert.Equal(2, SubGrupo.ListarPorNombre("SubGrupo IV").Rows.Count)

        For Each Codigo As String In {"IVS1", "IVS2"}
            SubGrupo.Eliminar(Codigo)
            ' Replace turns IVS1 into IVD1 and IVS2 into IVD2, so each subgroup is deleted before
            ' the department with the same number.
            Departamento.Eliminar(Codigo.Replace("S", "D"))
        Next
        ' The group is deleted last, after the subgroups that named it.
        Grupo.Eliminar("IVG1")
        Assert.False(Grupo.ValidarExistencia("IVG1"))
        Assert.False(SubGrupo.ValidarExistencia("IVS1"))
        Assert.Equal(0, Departamento.ListarPorCodigo("IVD").Rows.Count)
    End Sub

    <Fact>
    Public Sub EquivalenciasPorReferencia()
        ' Equivalences are keyed by Referencia rather than a code, and every call below passes the
        ' reference.
        Dim Equivalencia As New Equivalencias With {.Referencia = "IVE1", .Nombre = "Caja IV x 12", .Cantidad = 12D}
        Equivalencia.Insertar()
        Call New Equivalencias With {.Referencia = "IVE2", .Nombre = "Paca IV x 6", .Cantidad = 6D}.Insertar()
        Equivalencia.Cantidad = 24.5D
        Equivalencia.Modificar("IVE1")
        Dim Cargada As New Equivalencias
        Cargada.CargarEquivalencia("IVE1")
        Assert.Equal(24.5D, Cargada.Cantidad)
        Assert.Equal("Caja IV x 12", Cargada.Nombre)
        ' The partial reference IVE matches both rows.
        Assert.Equal(2, Equivalencia.ListarPorReferencia("IVE").Rows.Count)
        ' The first row is read from the REFERENCIA column; only "Paca IV x 6" begins with "Paca
        ' IV".
        Assert.Equal("IVE2", Equivalencia.ListarPorLetra("Paca IV").Rows(0)("REFERENCIA"))
        ' "IV x 6" sits in the middle of "Paca IV x 6", so ListarPorNombre matches anywhere in the
        ' name.
        Assert.Equal(1, Equivalencia.ListarPorNombre("IV x 6").Rows.Count)
        Equivalencia.Eliminar("IVE1")
        Equivalencia.Eliminar("IVE2")
        Assert.False(Equivalencia.ValidarExistencia("IVE1"))
        Assert.Equal(0, Equivalencia.ListarPorReferencia("IVE").Rows.Count)
    End Sub

    <Fact>
    Public Sub ProcesosProduccion()
        ' Bodega holds a warehouse code as plain text.
        Dim Proceso As New ProcesosProduccion With {.Codigo = "IVP1", .Nombre = "Proceso IV corte", .Orden = 1, .Bodega = "B1"}
        Proceso.Insertar()
        Call New ProcesosProduccion With {.Codigo = "IVP2", .Nombre = "Proceso IV armado", .Orden = 2, .Bodega = "B1"}.Insertar()
        Proceso.Orden = 3
        Proceso.Bodega = "B2"
        Proceso.Modificar("IVP1")
        Dim Cargado As New ProcesosProduccion
        Cargado.CargarProceso("IVP1")
        Assert.Equal(3, Cargado.Orden)
        Assert.Equal("B2", Cargado.Bodega)
        ' The partial code IVP matches both processes.
        Assert.Equal(2, Proceso.ListarPorCodigo("IVP").Rows.Count)
        ' Only "Proceso IV armado" begins with "Proceso IV a".
        Assert.Equal("IVP2", Proceso.ListarPorLetra("Proceso IV a").Rows(0)("CODIGO"))
        Proceso.Eliminar("IVP1")
        Proceso.Eliminar("IVP2")
        Assert.False(Proceso.ValidarExistencia("IVP1"))
        ' With both processes deleted, the name search finds nothing.
        Assert.Equal(0, Proceso.ListarPorNombre("Proceso IV").Rows.Count)
    End Sub

End Class
