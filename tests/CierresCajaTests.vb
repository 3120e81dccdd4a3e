''' <summary>
''' Runs the cash-close entity against the test database. Registrar inserts a close with fixed
''' dates, user and base value, then takes its Id from the last row listed for its terminal, so it
''' relies on ListarPorTerminal returning the newest close last. The test loads by terminal, updates
''' by Id and checks each search. Both closes are deleted in a Finally block, so a failed assertion
''' leaves no closes behind.
''' </summary>
<Collection("BaseDatos")>
Public Class CierresCajaTests

    Private Shared Function Registrar(ByVal Terminal As String, ByVal Inicial As String, ByVal Final As String) As Integer
        Dim Cierre As New CierresCaja With {.Terminal = Terminal, .Inicial = Inicial, .Final = Final, .FechaInicial = #6/3/2030 8:00:00 AM#,
            .FechaFinal = #6/3/2030 6:00:00 PM#, .Usuario = "ANA", .Vendedor = "V6", .ValorBase = 100000}
        Cierre.Insertar()
        Return CInt(Cierre.ListarPorTerminal(Terminal).Rows.Cast(Of DataRow).Last()("Id"))
    End Function

    <Fact>
    Public Sub RegistraModificaCargaListaYEliminaCierres()
        Dim Cierre As New CierresCaja
        Dim Primero As Integer = Registrar("CJ61", "96100001", "96100040")
        Dim Segundo As Integer = Registrar("CJ62", "96100041", "96100090")
        Try
            Assert.True(Cierre.ValidarExistencia(Segundo))
            Cierre.CargarCierreCaja("CJ61")
            Assert.Equal({"96100001", "96100040", "ANA"}, {Cierre.Inicial, Cierre.Final, Cierre.Usuario})
            Cierre.ValorBase = 150000
            Cierre.Final = "96100045"
            Cierre.Modificar(CStr(Primero))
            Dim Cargado As New CierresCaja
            Cargado.CargarCierreCaja("CJ61")
            Assert.Equal("96100045", Cargado.Final)
            Assert.Equal(150000D, Cargado.ValorBase)
            Assert.Equal(#6/3/2030 6:00:00 PM#, Cargado.FechaFinal)

            ' Terminal search matches partial terminals: 'CJ6' finds both closes and 'CJ69' finds
            ' none.
            Assert.Equal(2, Cierre.ListarPorTerminal("CJ6").Rows.Count)
            Assert.Equal(0, Cierre.ListarPorTerminal("CJ69").Rows.Count)
            Assert.Equal({"CJ62"}, Cierre.ListarPorFinal("96100090").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Terminal"))))
            Assert.Equal(2, Cierre.ListarPorLetra("961000").Rows.Count)
            ' An empty final number matches every close, so it lists as many rows as ListarTodos.
            Assert.Equal(Cierre.ListarPorFinal("").Rows.Count, Cierre.ListarTodos().Rows.Count)
        Finally
            Cierre.Eliminar(CStr(Primero))
            Cierre.Eliminar(CStr(Segundo))
        End Try
        Assert.False(Cierre.ValidarExistencia(Primero))
    End Sub

End Class
