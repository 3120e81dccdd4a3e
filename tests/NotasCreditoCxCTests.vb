''' <summary>
''' Tests receivable credit notes: the header, its lines, and what deleting lines does to the
''' invoice they point at. Deleting a header is expected to void the note and keep it findable.
''' Deleting lines removes the rows that were queued with AgregarDetalleEliminar. The last test
''' creates a receivable, removes it in Finally, and checks that only naturaleza 2 lines give their
''' value back to its Creditos.
''' </summary>
<Collection("BaseDatos")>
Public Class NotasCreditoCxCTests

    ''' <summary>
    ''' Inserts the line and returns it. The account depends on naturaleza, 130505 for 2 and 417505
    ''' otherwise, so a reload can show the account survived an update.
    ''' </summary>
    Private Shared Function Linea(ByVal Numero As String, ByVal Factura As String, ByVal Naturaleza As Integer, ByVal Valor As Decimal) As DetallesNotasCreditoCxC
        Dim Detalle As New DetallesNotasCreditoCxC With {.Numero = Numero, .Factura = Factura, .Naturaleza = Naturaleza, .Valor = Valor,
            .Descripcion = "Descuento", .CuentaContable = If(Naturaleza = 2, "130505", "417505"), .Ccostos = "C1"}
        Detalle.InsertarDetalle()
        Return Detalle
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYAnulaNotasCredito()
        For Each Numero As String In {"NC71", "NC72"}
            Call New NotasCreditoCxC With {.Numero = Numero, .Mes = "20245", .Nit = "N73", .Fecha = #5/10/2024#, .Valor = 100,
                .CuentaContable = "130505", .Zona = "Z1", .ClaveUsuario = "ana", .FechaCreacion = #5/10/2024#}.InsertarEncabezado()
        Next
        Dim Nota As New NotasCreditoCxC
        Nota.CargarEncabezado("NC71")
        Nota.Valor = 150
        Nota.Mes = "20246"
        Nota.ModificarEncabezado("NC71")
        Dim Cargada As New NotasCreditoCxC
        Cargada.CargarEncabezado("NC71")
        Assert.Equal(150D, Cargada.Valor)
        ' Mes stays 20245 although 20246 was set, so ModificarEncabezado is expected to leave the
        ' month alone.
        Assert.Equal("20245", Cargada.Mes)
        Assert.Equal("ana", Cargada.ClaveUsuario)
        Assert.Equal(2, Nota.ListarPorNumero("NC7").Rows.Count)
        ' NC79 matches nothing, so the two hits for NC7 come from a prefix match.
        Assert.Equal(0, Nota.ListarPorNumero("NC79").Rows.Count)
        Assert.Equal("NC72", Nota.ListarTodos().Select("Numero LIKE 'NC7%'", "Numero DESC")(0)("Numero"))

        Nota.Eliminar("NC72")
        Assert.True(Nota.ValidarExistencia("NC72"))
        Cargada.CargarEncabezado("NC72")
        Assert.True(Cargada.Anulado)
        Assert.False(Nota.ValidarExistencia("NC79"))

        ' NombreColumnasGenerico returns one row per column of the named table, with the name in
        ' COLUMN_NAME.
        Assert.Contains("NUM_DOC_ESPERA", Nota.NombreColumnasGenerico("TBLNOTASCREDITOCXC").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("COLUMN_NAME"))))
        ' CargarTablaGenerica runs the given SQL and names the result table with its second
        ' argument.
        Dim Tabla As DataTable = Nota.CargarTablaGenerica("SELECT Numero FROM TBLNOTASCREDITOCXC WHERE Nit = 'N73' AND Anulado = 1", "Anuladas")
        Assert.Equal("Anuladas", Tabla.TableName)
        Assert.Equal("NC72", Tabla.Rows(0)("Numero"))
    End Sub

    <Fact>
    Public Sub RegistraCargaYModificaLineas()
        Linea("NC73", "", 1, 45)
        Dim Detalle As DetallesNotasCreditoCxC = Linea("NC73", "", 1, 120)
        Dim Lineas As DataTable = Detalle.CargarDetalles("NC73")
        Assert.Equal(2, Lineas.Rows.Count)
        ' Rows(1) is expected to be the second line inserted, the one of 120.
        Dim Id As Integer = CInt(Lineas.Rows(1)("Id"))

        Detalle.CargarDetalle(Id)
        Detalle.Valor = 90
        Detalle.Anulado = 1
        Detalle.Modificar(Id)
        Dim Cargada As New DetallesNotasCreditoCxC
        Cargada.CargarDetalle(Id)
        Assert.Equal(90D, Cargada.Valor)
        Assert.Equal("417505", Cargada.CuentaContable)
        ' Anulado was set to 1 but reads back 0, so Modificar is expected not to write it.
        Assert.Equal(0, Cargada.Anulado)
        Assert.Equal(0, Detalle.CargarDetalles("NC79").Rows.Count)

        Detalle.AgregarDetalleEliminar(CInt(Lineas.Rows(0)("Id")))
        Detalle.AgregarDetalleEliminar(Id)
        ' Eliminar is given a month. Both queued lines, which name no invoice, are deleted.
        Detalle.Eliminar("20245")
        Assert.Equal(0, Detalle.CargarDetalles("NC73").Rows.Count)
    End Sub

    <Fact>
    Public Sub EliminarLineasDevuelveALaFacturaSoloLasDeNaturalezaDos()
        Dim Cuenta As New CuentasxCobrar With {.Numero = "74002", .Mes = "20245", .Nit = "N74", .Valor = 1000, .Creditos = 500,
            .Fecha = #5/2/2024#, .Vencimiento = #6/1/2024#, .FechaCreacion = #5/2/2024#}
        Cuenta.InsertarEncabezado()
        Try
            Dim Detalle As New DetallesNotasCreditoCxC
            Linea("NC74", "74002", 2, 120)
            Linea("NC74", "74002", 1, 80)
            For Each Fila As DataRow In Detalle.CargarDetalles("NC74").Rows
                Detalle.AgregarDetalleEliminar(CInt(Fila("Id")))
            Next
            Detalle.Eliminar("20245")

            Cuenta.CargarEncabezado("74002", "20245")
            ' 500 − 120 = 380: the naturaleza 2 line was taken off Creditos, the naturaleza 1 line
            ' of 80 left it alone, and Valor is unchanged.
            Assert.Equal(380D, Cuenta.Creditos)
            Assert.Equal(1000D, Cuenta.Valor)
            Assert.Equal(0, Detalle.CargarDetalles("NC74").Rows.Count)
            ' The queue is expected to be empty once Eliminar has run.
            Assert.Equal(0, Detalle.DetallesEliminados.Count)
        Finally
            Cuenta.Eliminar("74002", "20245")
        End Try
    End Sub

End Class
