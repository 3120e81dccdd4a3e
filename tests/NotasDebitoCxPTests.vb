''' <summary>
''' Mirrors the payable credit note tests for debit notes, with the reversals applied to the
''' payable's Creditos instead of Debitos. Linea returns the new line's Id. Factura registers a
''' payable for NIT99 and writes an opening Creditos through ModificarEncabezado. The expected
''' numbers show the naturaleza roles swapped relative to credit notes: naturaleza 1 lines are taken
''' off Creditos and naturaleza 2 lines are added.
''' </summary>
<Collection("BaseDatos")>
Public Class NotasDebitoCxPTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        Call New NotasDebitoCxP With {.Numero = Numero, .Mes = "03", .Fecha = Today, .FechaCreacion = Now, .Nit = Nit, .Valor = 70,
            .CuentaContable = "220505", .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    ''' <summary>
    ''' Returns the Id of the last row CargarDetalles gives, taken to be the line just inserted.
    ''' </summary>
    Private Shared Function Linea(ByVal Numero As String, ByVal Factura As String, ByVal Valor As Decimal, ByVal Naturaleza As Integer) As Integer
        Dim Detalle As New DetallesNotasDebitoCxP With {.Numero = Numero, .Factura = Factura, .Valor = Valor, .Naturaleza = Naturaleza,
            .Descripcion = "Flete", .CuentaContable = "220505", .Ccostos = "CC8"}
        Detalle.InsertarDetalle()
        Dim Lineas As DataTable = Detalle.CargarDetalles(Numero)
        Return Lineas.Rows(Lineas.Rows.Count - 1)("Id")
    End Function

    ''' <summary>A payable of NIT99 with Creditos already applied.</summary>
    Private Shared Sub Factura(ByVal Numero As String, ByVal Creditos As Decimal)
        ' The payable is registered, reloaded, and given its Creditos through ModificarEncabezado
        ' for month 03.
        CuentasxPagarTests.Registrar(Numero, "NIT99", 1000)
        Dim Cuenta As CuentasxPagar = CuentasxPagarTests.Cargar(Numero, "NIT99")
        Cuenta.Creditos = Creditos
        Cuenta.ModificarEncabezado(Numero, "03", "NIT99")
    End Sub

    <Fact>
    Public Sub RegistraModificaYBuscaNotasDebitoConSusLineas()
        Registrar("ND71", "NIT98")
        Registrar("ND72", "NIT98")
        Dim Id As Integer = Linea("ND71", "DPX1", 40, 1)
        Linea("ND71", "DPX2", 30, 1)
        Dim Nota As New NotasDebitoCxP
        Assert.True(Nota.ValidarExistencia("ND72"))
        Assert.False(Nota.ValidarExistencia("ND79"))

        Nota.CargarEncabezado("ND71")
        Nota.Valor = 90
        Nota.ModificarEncabezado("ND71")
        Dim Cargada As New NotasDebitoCxP
        Cargada.CargarEncabezado("ND71")
        Assert.Equal(90D, Cargada.Valor)
        Assert.Equal("NIT98", Cargada.Nit)

        Assert.Equal(2, Nota.ListarPorNumero("ND7").Rows.Count)
        ' ListarPorNit is expected to find both notes of NIT98.
        Assert.Equal(2, Nota.ListarPorNit("NIT98").Rows.Count)
        Assert.Equal(2, Nota.ListarTodos().Select("Nit = 'NIT98'").Length)
        Assert.Equal(2, Nota.CargarTablaGenerica("SELECT * FROM TBLNOTASDEBITOCXP WHERE Nit = 'NIT98'", "Notas").Rows.Count)
        Assert.Equal(1, Nota.NombreColumnasGenerico("TBLNOTASDEBITOCXP").Select("COLUMN_NAME = 'Cuentacontable'").Length)

        Dim Detalle As New DetallesNotasDebitoCxP
        Assert.Equal(2, Detalle.CargarDetalles("ND71").Rows.Count)
        Detalle.CargarDetalle(Id)
        Detalle.Valor = 60
        Detalle.Modificar(Id)
        Dim Leida As New DetallesNotasDebitoCxP
        Leida.CargarDetalle(Id)
        Assert.Equal(60D, Leida.Valor)
        ' Only Valor changed; the reload shows Factura DPX1 is kept.
        Assert.Equal("DPX1", Leida.Factura)
    End Sub

    <Fact>
    Public Sub AnularUnaNotaRevierteSusLineasEnLosCreditosDeLasFacturas()
        Factura("DB81", 300)
        Factura("DB82", 0)
        Registrar("ND83", "NIT99")
        ' The line on DB81 has naturaleza 1 and the line on DB82 has naturaleza 2, so voiding
        ' moves the two Creditos in opposite directions.
        Linea("ND83", "DB81", 50, 1)
        Linea("ND83", "DB82", 20, 2)

        Dim Nota As New NotasDebitoCxP
        Nota.Eliminar("ND83")

        ' Voiding reverses each line: DB81 goes 300 − 50 = 250 for naturaleza 1, and DB82 goes 0 +
        ' 20 = 20 for naturaleza 2.
        Assert.Equal(250D, CuentasxPagarTests.Cargar("DB81", "NIT99").Creditos)
        Assert.Equal(20D, CuentasxPagarTests.Cargar("DB82", "NIT99").Creditos)
        Nota.CargarEncabezado("ND83")
        Assert.True(Nota.Anulado)
    End Sub

    <Fact>
    Public Sub BorrarLineasRevierteSuValorEnLosCreditosYLasElimina()
        Factura("DB83", 100)
        Registrar("ND84", "NIT99")
        Dim Primera As Integer = Linea("ND84", "DB83", 30, 1)
        Dim Segunda As Integer = Linea("ND84", "DB83", 5, 2)
        ' A third line that is not queued, so it must survive the delete.
        Linea("ND84", "DB83", 1, 2)

        Dim Detalle As New DetallesNotasDebitoCxP
        Detalle.AgregarDetalleEliminar(Primera)
        Detalle.AgregarDetalleEliminar(Segunda)
        Detalle.Eliminar("03", "NIT99")

        ' Only the queued lines are reversed: 100 − 30 (naturaleza 1) + 5 (naturaleza 2) = 75. The
        ' line of 1 remains.
        Assert.Equal(75D, CuentasxPagarTests.Cargar("DB83", "NIT99").Creditos)
        Assert.Equal(1, Detalle.CargarDetalles("ND84").Rows.Count)
    End Sub

End Class
