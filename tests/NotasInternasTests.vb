''' <summary>
''' These tests exercise internal notes and their accounting lines. The helper Nota writes a header
''' and then one line per nature code, and returns the line ids that the tests use to load, change
''' and queue single lines. The first test checks existence, header edits, voiding by Eliminar,
''' search and listing. The second test ties a payable to the note through Documento and checks what
''' deleting the note's lines does to the payable's value.
''' </summary>
<Collection("BaseDatos")>
Public Class NotasInternasTests

    ''' <summary>A note with one accounting line a nature given, and the ids of its lines.</summary>
    Private Shared Function Nota(ByVal Numero As String, ByVal ParamArray Naturalezas() As Integer) As Integer()
        ' The header value is always 900, whatever lines follow, so the header total and the sum
        ' of the lines are never checked against each other.
        Call New NotasInternas With {.Numero = Numero, .Mes = "209501", .Fecha = Today, .Vencimiento = Today, .Comprobante = "NI", .Valor = 900, .FechaCreacion = Today, .ClaveUsuario = "ana"}.InsertarEncabezado()
        For Each Naturaleza As Integer In Naturalezas
            ' Nature 1 puts 300 in Debitos and any other nature puts 300 in Creditos; for example,
            ' nature 2 gives Debitos 0 and Creditos 300.
            Call New DetallesNotasInternas With {.Numero = Numero, .CuentaContable = "2205", .Descripcion = "Cruce", .Debitos = If(Naturaleza = 1, 300, 0), .Creditos = If(Naturaleza = 1, 0, 300), .Naturaleza = Naturaleza, .Nit = "N1", .Ccostos = "CC"}.InsertarDetalle()
        Next
        ' The ids come back in the row order of CargarDetalles; both tests rely on index 0 being
        ' the first nature passed and index 1 the second.
        Return New DetallesNotasInternas().CargarDetalles(Numero).Rows.Cast(Of DataRow)().Select(Function(Fila) CInt(Fila("Id"))).ToArray()
    End Function

    <Fact>
    Public Sub RegistraCargaModificaListaYAnulaNotas()
        Dim Lineas() As Integer = Nota("NI1", 1, 2)
        Nota("NI2")
        Dim Notas As New NotasInternas
        Assert.True(Notas.ValidarExistencia("NI2"))
        Assert.False(Notas.ValidarExistencia("NI9"))

        Notas.CargarEncabezado("NI1")
        Assert.Equal(900D, Notas.Valor)
        Notas.Valor = 950
        Notas.Factura = "F1"
        Notas.ModificarEncabezado("NI1")
        ' Eliminar voids the note rather than removing it, so CargarEncabezado("NI2") below still
        ' finds it, with Anulado set to 1.
        Notas.Eliminar("NI2")
        Dim Cargada As New NotasInternas
        Cargada.CargarEncabezado("NI1")
        Assert.Equal(950D, Cargada.Valor)
        Assert.Equal("F1", Cargada.Factura)
        Assert.Equal(0, Cargada.Anulado)
        Cargada.CargarEncabezado("NI2")
        Assert.Equal(1, Cargada.Anulado)
        ' A fragment from the middle of the number, "I2", is enough for ListarPorNumero to return
        ' NI2.
        Assert.Equal("NI2", Notas.ListarPorNumero("I2").Rows(0)("Numero"))
        Assert.Equal(2, Notas.ListarTodos().Select("Numero IN ('NI1', 'NI2')").Length)

        Dim Linea As New DetallesNotasInternas
        Linea.CargarDetalle(Lineas(1))
        Assert.Equal(300D, Linea.Creditos)
        Linea.Creditos = 250
        Linea.Modificar(Linea.Id)
        Dim Cargadas As DataTable = Linea.CargarDetalles("NI1")
        Assert.Equal(2, Cargadas.Rows.Count)
        ' The table names the column Credito even though the property is Creditos; row 1 is the
        ' nature-2 line that was changed from 300 to 250.
        Assert.Equal(250D, CDec(Cargadas.Rows(1)("Credito")))
    End Sub

    <Fact>
    Public Sub QuitarUnaLineaDeNaturalezaUnoDescuentaSuValorDeLaCuentaPorPagarDelDocumento()
        ' The payable has a value of 1000 and is linked to note NI3 through Documento, with the
        ' same month and Nit that CargarEncabezado uses below.
        Call New CuentasxPagar With {.Numero = "CP1", .Mes = "209501", .Nit = "N1", .Documento = "NI3", .Valor = 1000, .Fecha = Today, .Vencimiento = Today, .FechaCreacion = Today}.InsertarEncabezado()
        Dim Lineas() As Integer = Nota("NI3", 1, 2)

        Dim Detalle As New DetallesNotasInternas
        ' Both lines are only queued here; nothing is deleted until Eliminar runs with the month.
        Detalle.AgregarDetalleEliminar(Lineas(0))
        Detalle.AgregarDetalleEliminar(Lineas(1))
        Using Cajas As New Dialogos
            Detalle.Eliminar("209501")
            ' Within the Dialogos scope, the test expects Cerrados to count exactly one while
            ' Eliminar runs.
            Assert.Equal(1, Cajas.Cerrados)
        End Using

        Dim Cuenta As New CuentasxPagar
        Cuenta.CargarEncabezado("CP1", "209501", "N1")
        ' Only the nature-1 line (debit 300) is subtracted: 1000 - 300 = 700. The nature-2 credit
        ' line leaves the payable unchanged.
        Assert.Equal(700D, Cuenta.Valor)
        Assert.Equal(0, Detalle.CargarDetalles("NI3").Rows.Count)
        ' Eliminar empties the queue after deleting the queued lines.
        Assert.Empty(Detalle.DetallesEliminados)
    End Sub

End Class
