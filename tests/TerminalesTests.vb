''' <summary>
''' Covers the terminal catalogue and the assignment of terminals to users, where the user and the
''' terminal together form the key. The methods of TerminalesAsignadas take the terminal first and
''' the user second, while the properties are set by name.
''' </summary>
<Collection("BaseDatos")>
Public Class TerminalesTests

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaTerminales()
        Dim Terminal As New Terminales With {.CODIGO = "TRT1", .NOMBRE = "Caja TR uno", .LOCALIDADDANE = "05001", .BODEGA = "B1", .CONSECUTIVO = "C1"}
        Terminal.Insertar()
        Call New Terminales With {.CODIGO = "TRT2", .NOMBRE = "Caja TR dos", .BODEGA = "B1"}.Insertar()
        Terminal.BODEGA = "B2"
        Terminal.CONSECUTIVO = "C9"
        Terminal.Modificar("TRT1")
        Dim Cargada As New Terminales
        Cargada.Cargar("TRT1")
        Assert.Equal("B2", Cargada.BODEGA)
        Assert.Equal("C9", Cargada.CONSECUTIVO)
        ' Terminal still held LOCALIDADDANE from the insert, so Modificar wrote it back unchanged.
        Assert.Equal("05001", Cargada.LOCALIDADDANE)
        ' Row 0 is TRT2, because "Caja TR dos" comes before "Caja TR uno" by name.
        Assert.Equal("TRT2", Terminal.ListarPorNombre("Caja TR").Rows(0)("CODIGO"))
        Assert.True(Terminal.ListarTodos().Rows.Count >= 2)
        Terminal.Eliminar("TRT1")
        Terminal.Eliminar("TRT2")
        Assert.False(Terminal.ValidarExistencia("TRT1"))
        Assert.Equal(0, Terminal.ListarPorCodigo("TRT").Rows.Count)
    End Sub

    ''' <summary>The user and the terminal together are the key: Modificar can move either.</summary>
    <Fact>
    Public Sub AsignaTerminalesAUsuariosYLasCambia()
        Dim Asignacion As New TerminalesAsignadas With {.Usuario = "tr_ana", .Terminal = "TRT1"}
        Asignacion.Insertar()
        Asignacion.Terminal = "TRT2"
        ' Changing only Terminal and inserting again gives the first user a second assignment
        ' instead of updating the first.
        Asignacion.Insertar()
        Call New TerminalesAsignadas With {.Usuario = "tr_luis", .Terminal = "TRT1"}.Insertar()
        Assert.True(Asignacion.ValidarExistencia("TRT1", "tr_luis"))
        Assert.False(Asignacion.ValidarExistencia("TRT2", "tr_luis"))

        Dim Cargada As New TerminalesAsignadas
        Cargada.Cargar("TRT2", "tr_ana")
        Assert.Equal("tr_ana", Cargada.Usuario)
        Assert.Equal("TRT2", Cargada.Terminal)
        Cargada.Terminal = "TRT3"
        Cargada.Modificar("TRT2", "tr_ana")
        ' Modificar changes the key itself, so the old pair no longer exists.
        Assert.False(Asignacion.ValidarExistencia("TRT2", "tr_ana"))
        Dim DeAna As DataTable = Asignacion.ListarPorUsuario("tr_ana")
        Assert.Equal(2, DeAna.Rows.Count)
        ' The first user now holds TRT1 and TRT3, with TRT3 second.
        Assert.Equal("TRT3", DeAna.Rows(1)("Terminal"))
        Assert.True(Asignacion.ListarTodos().Rows.Count >= 3)

        Asignacion.Eliminar("TRT1", "tr_ana")
        Asignacion.Eliminar("TRT3", "tr_ana")
        Asignacion.Eliminar("TRT1", "tr_luis")
        Assert.Equal(0, Asignacion.ListarPorUsuario("tr_ana").Rows.Count)
        Assert.False(Asignacion.ValidarExistencia("TRT1", "tr_luis"))
    End Sub

End Class
