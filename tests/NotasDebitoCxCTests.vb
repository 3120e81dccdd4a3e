''' <summary>
''' Tests receivable debit notes: header update, search, void, line edits, and how deleting lines
''' changes the invoice they point at. Lines are built by Linea, whose account depends on
''' naturaleza. The second test sets up a receivable with both Debitos and Creditos and removes it
''' in Finally, so the asserts can show which of the two a deletion touches.
''' </summary>
<Collection("BaseDatos")>
Public Class NotasDebitoCxCTests

    Private Shared Function Linea(ByVal Numero As String, ByVal Factura As String, ByVal Naturaleza As Integer, ByVal Valor As Decimal) As DetallesNotasDebitoCxC
        Dim Detalle As New DetallesNotasDebitoCxC With {.Numero = Numero, .Factura = Factura, .Naturaleza = Naturaleza, .Valor = Valor,
            .Descripcion = "Intereses", .CuentaContable = If(Naturaleza = 2, "130505", "421005"), .Ccostos = "C1"}
        Detalle.InsertarDetalle()
        Return Detalle
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaNotasDebitoConSusLineas()
        For Each Numero As String In {"ND71", "ND72"}
            ' Anulado is set to False explicitly, so the Anulado = 0 query below finds ND71.
            Call New NotasDebitoCxC With {.Numero = Numero, .Mes = "20245", .Nit = "N75", .Fecha = #5/10/2024#, .Valor = 60,
                .CuentaContable = "130505", .Anulado = False, .FechaCreacion = #5/10/2024#}.InsertarEncabezado()
        Next
        Dim Nota As New NotasDebitoCxC
        Nota.CargarEncabezado("ND71")
        Nota.Valor = 75
        Nota.ModificarEncabezado("ND71")
        Dim Cargada As New NotasDebitoCxC
        Cargada.CargarEncabezado("ND71")
        Assert.Equal(75D, Cargada.Valor)
        Assert.Equal("N75", Cargada.Nit)
        Assert.Equal(2, Nota.ListarPorNumero("ND7").Rows.Count)
        Nota.Eliminar("ND72")
        Cargada.CargarEncabezado("ND72")
        Assert.True(Cargada.Anulado)
        Assert.True(Nota.ValidarExistencia("ND72"))
        Assert.False(Nota.ValidarExistencia("ND79"))
        ' Only ND71 is still in force after ND72 was voided.
        Assert.Equal(1, Nota.CargarTablaGenerica("SELECT * FROM TBLNOTASDEBITOCXC WHERE Nit = 'N75' AND Anulado = 0", "Vigentes").Rows.Count)

        Linea("ND71", "", 1, 75)
        Dim Detalle As DetallesNotasDebitoCxC = Linea("ND71", "", 1, 15)
        ' Rows(1) is the line of 15, the second one inserted.
        Dim Id As Integer = CInt(Detalle.CargarDetalles("ND71").Rows(1)("Id"))
        Detalle.CargarDetalle(Id)
        Detalle.Descripcion = "Mora"
        Detalle.Modificar(Id)
        Dim Lineas As DataTable = Detalle.CargarDetalles("ND71")
        ' Only the description changed; the order and the value 15 are as inserted.
        Assert.Equal({"Intereses", "Mora"}, Lineas.Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Descripcion"))))
        Assert.Equal(15D, CDec(Lineas.Rows(1)("Valor")))
        For Each Fila As DataRow In Lineas.Rows
            Detalle.AgregarDetalleEliminar(CInt(Fila("Id")))
        Next
        ' Every line was queued, so Eliminar leaves the note with none.
        Detalle.Eliminar("20245")
        Assert.Equal(0, Detalle.CargarDetalles("ND71").Rows.Count)
    End Sub

    <Fact>
    Public Sub EliminarLineasDeNaturalezaDosRebajaLosDebitosDeLaFactura()
        Dim Cuenta As New CuentasxCobrar With {.Numero = "76001", .Mes = "20245", .Nit = "N76", .Valor = 1000, .Debitos = 200, .Creditos = 300,
            .Fecha = #5/2/2024#, .Vencimiento = #6/1/2024#, .FechaCreacion = #5/2/2024#}
        Cuenta.InsertarEncabezado()
        Try
            Dim Detalle As New DetallesNotasDebitoCxC
            Linea("ND73", "76001", 2, 50)
            Linea("ND73", "76001", 1, 50)
            For Each Fila As DataRow In Detalle.CargarDetalles("ND73").Rows
                Detalle.AgregarDetalleEliminar(CInt(Fila("Id")))
            Next
            Detalle.Eliminar("20245")

            Cuenta.CargarEncabezado("76001", "20245")
            ' 200 − 50 = 150: the naturaleza 2 line came off Debitos, the naturaleza 1 line did
            ' not, and Creditos stays 300.
            Assert.Equal(150D, Cuenta.Debitos)
            Assert.Equal(300D, Cuenta.Creditos)
            Assert.Equal(0, Detalle.CargarDetalles("ND73").Rows.Count)
        Finally
            Cuenta.Eliminar("76001", "20245")
        End Try
    End Sub

End Class
