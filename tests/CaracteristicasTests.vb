''' <summary>
''' Tests the cable and polycarbonate characteristic catalogues in the same way. Each test inserts
''' two rows and finds the Consecutivo of one row by its description. It then loads that row,
''' changes Caracteristica, saves, reloads and checks it, searches by number and deletes it. The CCA
''' and CPC description prefixes keep each test's counts to its own rows. Only the edited row is
''' deleted, so one row per test stays behind.
''' </summary>
<Collection("BaseDatos")>
Public Class CaracteristicasTests

    ''' <summary>
    ''' Single throws unless exactly one row has the description, so a duplicate description fails
    ''' the test here.
    ''' </summary>
    Private Shared Function Consecutivo(ByVal Lista As DataTable, ByVal Descripcion As String) As Integer
        Return CInt(Lista.Rows.Cast(Of DataRow)().Single(Function(F) F("Descripcion").ToString() = Descripcion)("Consecutivo"))
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaCaracteristicasDeCable()
        Call New CaracteristicasCableBO With {.Fecha = #3/3/2025#, .Referencia = "CAB-14", .Descripcion = "CCA cable 14", .Elemento = "Cobre", .Caracteristica = "Calibre 14"}.Insertar()
        Call New CaracteristicasCableBO With {.Fecha = #3/3/2025#, .Referencia = "CAB-12", .Descripcion = "CCA cable 12", .Elemento = "Cobre", .Caracteristica = "Calibre 12"}.Insertar()
        Dim Cable As New CaracteristicasCableBO
        ' The name search matches part of the text, so "CCA cable 14" and "CCA cable 12" both
        ' match "CCA cable".
        Dim Lista As DataTable = Cable.ListarPorNombre("CCA cable")
        Assert.Equal(2, Lista.Rows.Count)
        Dim Id As Integer = Consecutivo(Lista, "CCA cable 12")
        ' Loading before the change fills the other fields, and the Referencia check below shows
        ' Modificar kept them.
        Cable.Cargar(Id)
        Cable.Caracteristica = "Calibre 12 AWG"
        Cable.Modificar(Id)

        Dim Cargado As New CaracteristicasCableBO
        Cargado.Cargar(Id)
        Assert.Equal("Calibre 12 AWG", Cargado.Caracteristica)
        Assert.Equal("CAB-12", Cargado.Referencia)
        Assert.Contains(Id, Cable.ListarPorCodigo(Id).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))
        ' A name that matches no row gives an empty table, not an error.
        Assert.Equal(0, Cable.ListarPorNombre("CCA alambre").Rows.Count)

        Cable.Eliminar(Id)
        Assert.False(Cable.ValidarExistencia(Id))
        ' Only the cable 12 row was deleted, so the cable 14 row is the single CCA row left.
        Assert.Equal(1, Cable.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(F) F("Descripcion").ToString().StartsWith("CCA")))
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaCaracteristicasDePolicarbonato()
        Call New CaracteristicasPolicarbonatoBO With {.Fecha = #3/4/2025#, .Referencia = "PC-CL", .Descripcion = "CPC claro", .Elemento = "Lamina", .Caracteristica = "2 mm"}.Insertar()
        Call New CaracteristicasPolicarbonatoBO With {.Fecha = #3/4/2025#, .Referencia = "PC-OP", .Descripcion = "CPC opal", .Elemento = "Lamina", .Caracteristica = "3 mm"}.Insertar()
        Dim Poli As New CaracteristicasPolicarbonatoBO
        ' Even with the trailing space, "CPC " still matches both descriptions.
        Dim Lista As DataTable = Poli.ListarPorNombre("CPC ")
        Assert.Equal(2, Lista.Rows.Count)
        Dim Id As Integer = Consecutivo(Lista, "CPC opal")
        Poli.Cargar(Id)
        Poli.Caracteristica = "4 mm"
        Poli.Modificar(Id)

        Dim Cargado As New CaracteristicasPolicarbonatoBO
        Cargado.Cargar(Id)
        Assert.Equal(Id, Cargado.Consecutivo)
        Assert.Equal("4 mm", Cargado.Caracteristica)
        ' The literal is in month/day form, so this is 4 March 2025, unchanged by Modificar.
        Assert.Equal(#3/4/2025#, Cargado.Fecha)
        Assert.Contains(Id, Poli.ListarPorCodigo(Id).Rows.Cast(Of DataRow)().Select(Function(F) CInt(F("Consecutivo"))))

        Poli.Eliminar(Id)
        Assert.False(Poli.ValidarExistencia(Id))
        ' The "CPC claro" row was never deleted, so exactly one CPC row remains.
        Assert.Equal(1, Poli.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(F) F("Descripcion").ToString().StartsWith("CPC")))
    End Sub

End Class
