''' <summary>
''' Tests CuentasxPagar payables keyed by Numero, Mes and Nit. Registrar and Cargar are Friend
''' Shared so other test classes can reuse them, and Cargar always reads month 03. One test covers
''' editing by key and by document, searches, anulling and removal. The other checks the monthly
''' balance per supplier.
''' </summary>
<Collection("BaseDatos")>
Public Class CuentasxPagarTests

    ''' <summary>A payable of month "03" to supplier Nit, for document Documento.</summary>
    Friend Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String, ByVal Valor As Decimal, Optional ByVal Documento As String = Nothing,
                                Optional ByVal Mes As String = "03")
        ' Every payable gets today as Fecha, a due date 30 days later and an exchange rate of 1.
        ' Documento stays Nothing unless one is given.
        Call New CuentasxPagar With {.Numero = Numero, .Mes = Mes, .Nit = Nit, .Fecha = Today, .Vencimiento = Today.AddDays(30), .FechaCreacion = Now,
            .Valor = Valor, .Documento = Documento, .CuentaContable = "220505", .TasaCambio = 1}.InsertarEncabezado()
    End Sub

    ''' <summary>The stored payable, loaded through CargarEncabezado.</summary>
    Friend Shared Function Cargar(ByVal Numero As String, ByVal Nit As String) As CuentasxPagar
        Dim Cuenta As New CuentasxPagar
        Cuenta.CargarEncabezado(Numero, "03", Nit)
        Return Cuenta
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaAnulaYBorraCuentasPorPagar()
        Registrar("CP81", "NIT93", 1000, "GA81")
        Registrar("CP82", "NIT93", 400)
        Registrar("CN83", "NIT94", 700, "GA81", "04")
        Dim Cuenta As New CuentasxPagar
        Assert.True(Cuenta.ValidarExistencia("CP81", "03", "NIT93"))
        ' The same Numero and Nit under month 04 form another key, and that key does not exist.
        Assert.False(Cuenta.ValidarExistencia("CP81", "04", "NIT93"))

        Cuenta.CargarEncabezado("CP82", "03", "NIT93")
        Cuenta.Creditos = 50
        Cuenta.ModificarEncabezado("CP82", "03", "NIT93")
        Assert.Equal(50D, Cargar("CP82", "NIT93").Creditos)
        Assert.Equal(400D, Cargar("CP82", "NIT93").Valor)

        Dim PorDocumento As New CuentasxPagar
        ' ListarPorDocumento also loads the match into the instance, which is why Valor reads
        ' 1000. CN83 shares document GA81 but is in month 04, which leaves one row.
        Assert.Equal(1, PorDocumento.ListarPorDocumento("GA81", "03").Rows.Count)
        Assert.Equal(1000D, PorDocumento.Valor)
        PorDocumento.Valor = 900
        ' The loaded row is written back by document and month, so only CP81 gets 900, while CN83
        ' in month 04 keeps 700.
        PorDocumento.ModificarPorDocumento("GA81", "03")
        Assert.Equal(900D, Cargar("CP81", "NIT93").Valor)
        Dim OtroMes As New CuentasxPagar
        OtroMes.CargarEncabezado("CN83", "04", "NIT94")
        Assert.Equal(700D, OtroMes.Valor)

        ' The prefix CP8 catches CP81 and CP82 but not CN83.
        Assert.Equal(2, Cuenta.ListarPorNumero("CP8").Rows.Count)
        Assert.Equal(1, Cuenta.ListarPorNumeroMes("CP82", "03").Rows.Count)
        Assert.Equal(0, Cuenta.ListarPorNumeroMes("CP82", "04").Rows.Count)
        Assert.Equal(2, Cuenta.ListarTodos().Select("Nit = 'NIT93'").Length)
        Assert.Equal(2, Cuenta.ObtenerCuentas("SELECT Numero FROM TBLCUENTASXPAGAR WHERE Nit = 'NIT93'").Rows.Count)

        Dim Anular As New CuentasxPagar With {.Mes = "03", .Nit = "NIT93"}
        ' Eliminar takes Mes and Nit from the instance and only the Numero as an argument. The
        ' payable stays, but it is marked with Anulado equal to 1.
        Anular.Eliminar("CP82")
        Assert.Equal(1, Cargar("CP82", "NIT93").Anulado)
        ' Unlike Eliminar, MarcarEliminar leaves the key no longer found.
        Cuenta.MarcarEliminar("CP81", "03", "NIT93")
        Assert.False(Cuenta.ValidarExistencia("CP81", "03", "NIT93"))
    End Sub

    <Fact>
    Public Sub ElSaldoDelMesSumaValorSaldoInicialYCreditosMenosDebitos()
        Registrar("SP83", "NIT94", 1000)
        Registrar("SP84", "NIT94", 0)
        Registrar("SP85", "NIT94", 700, Mes:="04")
        Registrar("SP86", "NIT95", 200)
        Dim Cuenta As CuentasxPagar = Cargar("SP83", "NIT94")
        Cuenta.Debitos = 300
        Cuenta.ModificarEncabezado("SP83", "03", "NIT94")
        Cuenta = Cargar("SP84", "NIT94")
        Cuenta.SaldoInicioMes = 500
        Cuenta.Creditos = 100
        Cuenta.ModificarEncabezado("SP84", "03", "NIT94")

        ' For NIT94 in month 03, SP83 gives 1000 - 300 = 700 and SP84 gives 0 + 500 + 100 = 600,
        ' which is 1300 in all. SP85 belongs to month 04 and SP86 to NIT95, so neither is
        ' included.
        Assert.Equal(1300D, Cuenta.Saldo("NIT94", "03"))
        Assert.Equal(700D, Cuenta.Saldo("NIT94", "04"))
        ' A supplier with no payables sums to zero.
        Assert.Equal(0D, Cuenta.Saldo("NIT96", "03"))
    End Sub

End Class
