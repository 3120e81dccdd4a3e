''' <summary>
''' Tests payable credit notes and how voiding a note or deleting its lines reverses their values on
''' the payables they name. Payables come from CuentasxPagarTests helpers. Linea returns the new
''' line's Id so the tests can load, edit or queue it. The reversal asserts show that naturaleza 2
''' lines are taken off the payable's Debitos and naturaleza 1 lines are added to it.
''' </summary>
<Collection("BaseDatos")>
Public Class NotasCreditoCxPTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        Call New NotasCreditoCxP With {.Numero = Numero, .Mes = "03", .Fecha = Today, .FechaCreacion = Now, .Nit = Nit, .Valor = 70,
            .CuentaContable = "220505", .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    ''' <summary>
    ''' Returns the Id of the last row CargarDetalles gives, taken to be the line just inserted.
    ''' </summary>
    Private Shared Function Linea(ByVal Numero As String, ByVal Factura As String, ByVal Valor As Decimal, ByVal Naturaleza As Integer) As Integer
        Dim Detalle As New DetallesNotasCreditoCxP With {.Numero = Numero, .Factura = Factura, .Valor = Valor, .Naturaleza = Naturaleza,
            .Descripcion = "Descuento", .CuentaContable = "220505", .Ccostos = "CC8"}
        Detalle.InsertarDetalle()
        Dim Lineas As DataTable = Detalle.CargarDetalles(Numero)
        Return Lineas.Rows(Lineas.Rows.Count - 1)("Id")
    End Function

    ''' <summary>A payable of NIT97 with Debitos already applied.</summary>
    Private Shared Sub Factura(ByVal Numero As String, ByVal Debitos As Decimal)
        ' The payable is registered, reloaded, and given its Debitos through ModificarEncabezado
        ' for month 03.
        CuentasxPagarTests.Registrar(Numero, "NIT97", 1000)
        Dim Cuenta As CuentasxPagar = CuentasxPagarTests.Cargar(Numero, "NIT97")
        Cuenta.Debitos = Debitos
        Cuenta.ModificarEncabezado(Numero, "03", "NIT97")
    End Sub

    <Fact>
    Public Sub RegistraModificaYBuscaNotasCreditoConSusLineas()
        Registrar("NC71", "NIT96")
        Registrar("NC72", "NIT96")
        Dim Id As Integer = Linea("NC71", "CPX1", 40, 1)
        Linea("NC71", "CPX2", 30, 1)
        Dim Nota As New NotasCreditoCxP
        Assert.True(Nota.ValidarExistencia("NC72"))
        Assert.False(Nota.ValidarExistencia("NC79"))

        Nota.CargarEncabezado("NC71")
        Nota.Valor = 90
        Nota.ModificarEncabezado("NC71")
        Dim Cargada As New NotasCreditoCxP
        Cargada.CargarEncabezado("NC71")
        Assert.Equal(90D, Cargada.Valor)
        Assert.Equal("NIT96", Cargada.Nit)

        Assert.Equal(2, Nota.ListarPorNumero("NC7").Rows.Count)
        Assert.Equal(2, Nota.ListarTodos().Select("Nit = 'NIT96'").Length)
        Assert.Equal(2, Nota.CargarTablaGenerica("SELECT * FROM TBLNOTASCREDITOCXP WHERE Nit = 'NIT96'", "Notas").Rows.Count)
        Assert.Equal(1, Nota.NombreColumnasGenerico("TBLNOTASCREDITOCXP").Select("COLUMN_NAME = 'Cuentacontable'").Length)

        Dim Detalle As New DetallesNotasCreditoCxP
        Assert.Equal(2, Detalle.CargarDetalles("NC71").Rows.Count)
        Detalle.CargarDetalle(Id)
        Detalle.Valor = 60
        ' Only Valor changes. The reload checks that Factura CPX1 is kept.
        Detalle.Modificar(Id)
        Dim Leida As New DetallesNotasCreditoCxP
        Leida.CargarDetalle(Id)
        Assert.Equal(60D, Leida.Valor)
        Assert.Equal("CPX1", Leida.Factura)
    End Sub

    <Fact>
    Public Sub AnularUnaNotaRevierteSusLineasEnLosDebitosDeLasFacturas()
        Factura("CN81", 300)
        Factura("CN82", 0)
        Registrar("NC83", "NIT97")
        ' The line on CN81 has naturaleza 2 and the line on CN82 has naturaleza 1, so voiding
        ' moves the two Debitos in opposite directions.
        Linea("NC83", "CN81", 50, 2)
        Linea("NC83", "CN82", 20, 1)

        Dim Nota As New NotasCreditoCxP
        Nota.Eliminar("NC83")

        ' Voiding reverses each line: CN81 goes 300 − 50 = 250 for naturaleza 2, and CN82 goes 0 +
        ' 20 = 20 for naturaleza 1.
        Assert.Equal(250D, CuentasxPagarTests.Cargar("CN81", "NIT97").Debitos)
        Assert.Equal(20D, CuentasxPagarTests.Cargar("CN82", "NIT97").Debitos)
        Nota.CargarEncabezado("NC83")
        Assert.True(Nota.Anulado)
    End Sub

    <Fact>
    Public Sub BorrarLineasRevierteSuValorEnLosDebitosYLasElimina()
        Factura("CN83", 100)
        Registrar("NC84", "NIT97")
        Dim Primera As Integer = Linea("NC84", "CN83", 30, 2)
        Dim Segunda As Integer = Linea("NC84", "CN83", 5, 1)
        ' A third line that is not queued, so it must survive the delete.
        Linea("NC84", "CN83", 1, 1)

        Dim Detalle As New DetallesNotasCreditoCxP
        Detalle.AgregarDetalleEliminar(Primera)
        Detalle.AgregarDetalleEliminar(Segunda)
        ' Eliminar takes the month and the NIT of the payables the lines name.
        Detalle.Eliminar("03", "NIT97")

        ' Only the queued lines are reversed: 100 − 30 (naturaleza 2) + 5 (naturaleza 1) = 75. The
        ' line of 1 remains.
        Assert.Equal(75D, CuentasxPagarTests.Cargar("CN83", "NIT97").Debitos)
        Assert.Equal(1, Detalle.CargarDetalles("NC84").Rows.Count)
    End Sub

End Class
