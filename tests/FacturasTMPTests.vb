''' <summary>
''' Exercises the temporary invoice class FacturasTMP against the database. Headers are inserted
''' through Nueva, then modified, reloaded into fresh objects, listed and deleted. Detail lines go
''' through DetallesFacturasTMP, where they are inserted, edited and removed one by one, through a
''' queue or all at once. The receivables rebuilds and the November close run through the shared
''' Ventas checks, which receive this class's methods as delegates. Each test uses its own numbers
''' or NIT, and a Finally block deletes those rows so a failed assertion does not leave data behind
''' for the next run.
''' </summary>
<Collection("BaseDatos")>
Public Class FacturasTMPTests

    ''' <summary>
    ''' Inserts before returning, so the caller gets an object whose row already exists and can
    ''' reuse it to call the other methods. The optional month lets ComprobarCartera spread invoices
    ''' over several months.
    ''' </summary>
    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String, Optional ByVal Mes As String = "203006") As FacturasTMP
        Dim Factura As New FacturasTMP With {.Numero = Numero, .Mes = Mes, .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Valor = 1000, .Iva = 190, .Mesa = "M1", .Propina = 50}
        Factura.InsertarEncabezado()
        Return Factura
    End Function

    <Fact>
    Public Sub RegistraModificaListaYEliminaFacturasTemporales()
        Try
            Dim Factura As FacturasTMP = Nueva("96200001", "N71")
            Nueva("96200002", "N71")
            ' The same number with another NIT is expected to fail, so the number works as the
            ' header's unique key.
            Assert.ThrowsAny(Of Exception)(Sub() Nueva("96200001", "N79"))
            Assert.True(Factura.ValidarExistencia("96200002"))

            Factura.Mesa = "M9"
            Factura.ModificarEncabezado("96200001")
            Factura.Valor = 3000
            Factura.ModificarEncabezadoConexion("96200002")
            ' Modifying a number that has no row is expected to throw rather than silently change
            ' nothing.
            Assert.ThrowsAny(Of Exception)(Sub() Factura.ModificarEncabezado("96299999"))
            ' A fresh object proves the values came from the table and not from the object that
            ' wrote them.
            Dim Cargada As New FacturasTMP
            Cargada.CargarEncabezado("96200001")
            Assert.Equal({"N71", "M9"}, {Cargada.Nit, Cargada.Mesa})
            Assert.Equal(50D, Cargada.Propina)
            Cargada.CargarEncabezado("96200002")
            Assert.Equal(3000D, Cargada.Valor)

            ' ListarPorNumero matches by prefix. 962000 returns both numbers in ascending order,
            ' 96299 returns none, and an empty prefix returns as many rows as ListarTodos.
            Assert.Equal({"96200001", "96200002"}, Factura.ListarPorNumero("962000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("NUMERO"))))
            Assert.Equal(0, Factura.ListarPorNumero("96299").Rows.Count)
            Assert.Equal(Factura.ListarPorNumero("").Rows.Count, Factura.ListarTodos().Rows.Count)
            ' The first column of the returned table holds the column names of the table that is
            ' named.
            Assert.Contains("MESA", Factura.NombreColumnasGenerico("TBLFACTURASTMP").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila(0))))

            Factura.Eliminar("96200001")
            Assert.False(Factura.ValidarExistencia("96200001"))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURASTMP WHERE NUMERO LIKE '962000%'")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasTemporalesSeCarganModificanYBorran()
        ' Cantidad copies Division, so the final quantities show which line was edited: R6A
        ' division 2 starts at 2 and ends at 7.
        Dim Linea = Sub(Referencia As String, Division As Integer)
                        Call New DetallesFacturasTMP With {.Numero = "96200003", .Referencia = Referencia, .Division = Division, .Cantidad = Division, .Valor = 100}.InsertarDetalle()
                    End Sub
        Try
            Linea("R6A", 1)
            Linea("R6A", 2)
            Linea("R6B", 1)
            Linea("R6C", 1)
            Dim Detalle As New DetallesFacturasTMP
            Assert.Equal(4, Detalle.CargarDetalles("96200003").Rows.Count)

            ' A line is found by reference, invoice number and division together, because R6A
            ' exists in divisions 1 and 2.
            Detalle.CargarDetalle("R6A", "96200003", 2)
            Assert.Equal(2D, Detalle.Cantidad)
            Detalle.Cantidad = 7
            Detalle.Modificar("R6A", "96200003", 2)
            Assert.ThrowsAny(Of Exception)(Sub() Detalle.Modificar("R6A", "96200003", 9))
            ' R6A division 1 is removed directly. R6B goes through the queue instead: loading it
            ' sets Id, AgregarDetalleEliminar queues that Id, and Eliminar deletes what was
            ' queued.
            Detalle.EliminarLinea("96200003", "R6A", 1)
            Detalle.CargarDetalle("R6B", "96200003", 1)
            Detalle.AgregarDetalleEliminar(Detalle.Id)
            Detalle.Eliminar()
            ' Of the four lines only R6A 2 and R6C 1 remain. The {2:0} format drops the decimals
            ' of the quantity.
            Assert.Equal({"R6A 2 7", "R6C 1 1"}, Detalle.CargarDetalles("96200003").Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1} {2:0}", Fila("REFERENCIA"), Fila("DIVISION"), Fila("CANTIDAD"))))

            Detalle.EliminarTodos("96200003")
            Assert.Equal(0, Detalle.CargarDetalles("96200003").Rows.Count)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLDETALLESFACTURASTMP WHERE NUMERO = '96200003'")
        End Try
    End Sub

    <Fact>
    Public Sub LaCarteraSeOrganizaDesdeLasFacturasTemporales()
        Try
            Dim Factura As New FacturasTMP
            ' The lambda adapts Nueva to Registrar's (number, month) signature with NIT N72. Every
            ' rebuild is a delegate bound to the same instance.
            Ventas.ComprobarCartera(Sub(Numero, Mes) Nueva(Numero, "N72", Mes), AddressOf Factura.OrganizarCartera, AddressOf Factura.OrganizarCarteraMayo,
                                    AddressOf Factura.OrganizarCarteraJ, AddressOf Factura.OrganizarCarteraJulio, AddressOf Factura.OrganizarCartera464748)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURASTMP WHERE NIT = 'N72'")
        End Try
    End Sub

    <Fact>
    Public Sub ElCierreDeNoviembreLlevaLoPendienteADiciembre()
        Ventas.ComprobarCierre(AddressOf New FacturasTMP().CerrarMesCorrectamente)
    End Sub

End Class
