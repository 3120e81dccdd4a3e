''' <summary>
''' Runs action types through insert, edit, load, search by name and by code, and delete.
''' </summary>
<Collection("BaseDatos")>
Public Class TiposAccionesTests

    <Fact>
    Public Sub RegistraYBuscaTiposDeAccionConTop()
        Dim Tipo As New TiposAccionesBO With {.Codigo = "TA1", .Nombre = "Correctiva"}
        Tipo.Insertar()
        Tipo.Codigo = "TA2"
        Tipo.Nombre = "Preventiva"
        ' After the second insert the object holds TA2's values; only Nombre is changed before
        ' Modificar("TA1") rewrites the first row.
        Tipo.Insertar()

        Tipo.Nombre = "Accion correctiva"
        Tipo.Modificar("TA1")
        Dim Cargado As New TiposAccionesBO
        Cargado.CargarTipoAccion("TA1")
        Assert.Equal("Accion correctiva", Cargado.Nombre)

        ' ListarPorNombre reads with Query.Top, which the stand-in turns into LIMIT.
        Assert.Equal(2, Tipo.ListarPorNombre("tiva").Rows.Count)
        ' "2" occurs in TA2 but not in TA1, so row 0 is TA2.
        Assert.Equal("TA2", Tipo.ListarPorCodigo("2").Rows(0)("Codigo"))

        Tipo.Eliminar("TA1")
        Tipo.Eliminar("TA2")
        Assert.False(Tipo.ValidarExistencia("TA2"))
        Assert.Equal(0, Tipo.ListarPorNombre("").Rows.Count)
    End Sub

End Class
