''' <summary>
''' Tests FacturasT and DetallesFacturasT in two modes. The ...T methods take the table name as a
''' parameter and are aimed here at TBLFACTURASTMP and TBLDETALLESFACTURASTMP, while the methods
''' without a table name pick their own. Every object built is first passed through Ventas.Completa,
''' which turns any Nothing string property into an empty string. The receivables and month-close
''' checks reuse the shared Ventas helpers with this class's methods. Numbers with prefix 963000,
''' NITs N81 to N83 and one TBLFACTURAS row are removed in Finally blocks.
''' </summary>
<Collection("BaseDatos")>
Public Class FacturasTTests

    ''' <summary>
    ''' These are the same tables the FacturasTMP tests use, so the ...T calls can be checked
    ''' against known columns and cleaned up with plain SQL.
    ''' </summary>
    Private Const Tabla As String = "TBLFACTURASTMP", TablaLineas As String = "TBLDETALLESFACTURASTMP"

    ''' <summary>
    ''' Unlike the FacturasTMP helper this one does not insert, so each test chooses
    ''' InsertarEncabezadoT or InsertarEncabezado. Propina is left unset and becomes an
    ''' empty-string-free zero default.
    ''' </summary>
    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String, Optional ByVal Mes As String = "203006") As FacturasT
        Return Ventas.Completa(New FacturasT With {.Numero = Numero, .Mes = Mes, .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Valor = 1000, .Iva = 190, .Mesa = "M1"})
    End Function

    ''' <summary>
    ''' Cantidad copies Division, so a quantity that differs from the division marks an edited line.
    ''' </summary>
    Private Shared Function Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Division As Integer) As DetallesFacturasT
        Return Ventas.Completa(New DetallesFacturasT With {.Numero = Numero, .Referencia = Referencia, .Division = Division, .Cantidad = Division, .Valor = 100})
    End Function

    ''' <summary>
    ''' The formatted lines are sorted, so the assertions do not depend on the order the loader
    ''' returns rows in. Each entry is reference, division and whole quantity, for example R6A 2 9.
    ''' </summary>
    Private Shared Function Lineas(ByVal Tabla As DataTable) As IEnumerable(Of String)
        Return Tabla.Rows.Cast(Of DataRow).Select(Function(Fila) String.Format("{0} {1} {2:0}", Fila("REFERENCIA"), Fila("DIVISION"), Fila("CANTIDAD"))).OrderBy(Function(Texto) Texto)
    End Function

    <Fact>
    Public Sub EnLaTablaQueSeNombraRegistraModificaCargaYBorraFacturasYLineas()
        Try
            Dim Factura As FacturasT = Nueva("96300001", "N81")
            Factura.InsertarEncabezadoT(Tabla)
            Nueva("96300002", "N81").InsertarEncabezadoT(Tabla)
            Assert.True(Factura.ValidarExistenciaT(Tabla, "96300002"))
            ' An absent number yields False rather than an exception.
            Assert.False(Factura.ValidarExistenciaT(Tabla, "96399999"))
            Factura.Mesa = "M4"
            Factura.Propina = 20
            ' Propina was not set by Nueva. After reloading, both the new tip of 20 and the
            ' untouched Iva of 190 are checked.
            Factura.ModificarEncabezadoT(Tabla, "96300001")
            Dim Cargada As New FacturasT
            Cargada.CargarEncabezadoT(Tabla, "96300001")
            Assert.Equal({"N81", "M4"}, {Cargada.Nit, Cargada.Mesa})
            Assert.Equal({20D, 190D}, {Cargada.Propina, Cargada.Iva})
            ' CargarTablaGenerica runs the given SQL as it stands; both N81 headers match.
            Assert.Equal(2, Factura.CargarTablaGenerica("SELECT NUMERO FROM TBLFACTURASTMP WHERE NIT = 'N81'", "Facturas").Rows.Count)
            Assert.Contains("DIVISION", Factura.NombreColumnasGenerico(TablaLineas).Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila(0))))

            Linea("96300001", "R6A", 1).InsertarDetalleT(TablaLineas)
            Linea("96300001", "R6A", 2).InsertarDetalleT(TablaLineas)
            Linea("96300001", "R6B", 1).InsertarDetalleT(TablaLineas)
            Dim Detalle As New DetallesFacturasT
            Detalle.CargarDetalleT(TablaLineas, "R6A", "96300001", 2)
            Detalle.Cantidad = 9
            Detalle.ModificarT(TablaLineas, "R6A", "96300001", 2)
            ' After the edit, R6A division 2 holds 9. Removing R6A division 1 leaves that line and
            ' R6B.
            Detalle.EliminarLineaT(TablaLineas, "96300001", "R6A", 1)
            Assert.Equal({"R6A 2 9", "R6B 1 1"}, Lineas(Detalle.CargarDetallesT(TablaLineas, "96300001")))
            Detalle.EliminarTodosT(TablaLineas, "96300001")
            Assert.Equal(0, Detalle.CargarDetallesT(TablaLineas, "96300001").Rows.Count)

            Factura.EliminarT(Tabla, "96300001")
            Factura.EliminarT(Tabla, "96300002")
            Assert.False(Factura.ValidarExistenciaT(Tabla, "96300001"))
        Finally
            ' Both statements run in order, one call each, even when the test failed halfway.
            Ventas.Ejecutar("DELETE FROM TBLFACTURASTMP WHERE NIT = 'N81'", "DELETE FROM TBLDETALLESFACTURASTMP WHERE NUMERO = '96300001'")
        End Try
    End Sub

    <Fact>
    Public Sub RegistraModificaListaYEliminaFacturasYLineasTemporales()
        Try
            Dim Factura As FacturasT = Nueva("96300003", "N82")
            ' This is the same flow without table names. The cleanup below deletes from
            ' TBLFACTURASTMP and TBLDETALLESFACTURASTMP for these numbers.
            Factura.InsertarEncabezado()
            Nueva("96300004", "N82").InsertarEncabezado()
            Factura.Mesa = "M7"
            Factura.ModificarEncabezado("96300003")
            Factura.Valor = 4000
            ' ModificarEncabezadoConexion writes the current Valor of 4000 onto the other number,
            ' 96300004.
            Factura.ModificarEncabezadoConexion("96300004")
            Dim Cargada As New FacturasT
            Cargada.CargarEncabezado("96300003")
            Assert.Equal("M7", Cargada.Mesa)
            Cargada.CargarEncabezado("96300004")
            Assert.Equal(4000D, Cargada.Valor)
            Assert.Equal({"96300003", "96300004"}, Factura.ListarPorNumero("963000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("NUMERO"))))
            Assert.Equal(Factura.ListarPorNumero("").Rows.Count, Factura.ListarTodos().Rows.Count)
            ' Only 96300004 is deleted, and 96300003 must still be found.
            Factura.Eliminar("96300004")
            Assert.False(Factura.ValidarExistencia("96300004"))
            Assert.True(Factura.ValidarExistencia("96300003"))

            Linea("96300003", "R6A", 1).InsertarDetalle()
            Linea("96300003", "R6A", 2).InsertarDetalle()
            Linea("96300003", "R6B", 1).InsertarDetalle()
            Linea("96300003", "R6C", 1).InsertarDetalle()
            Dim Detalle As New DetallesFacturasT
            Detalle.CargarDetalle("R6A", "96300003", 2)
            Detalle.Cantidad = 8
            Detalle.Modificar("R6A", "96300003", 2)
            Detalle.EliminarLinea("96300003", "R6A", 1)
            ' R6B is loaded so that its Id can be queued, and Eliminar then removes only the
            ' queued line.
            Detalle.CargarDetalle("R6B", "96300003", 1)
            Detalle.AgregarDetalleEliminar(Detalle.Id)
            Detalle.Eliminar()
            Assert.Equal({"R6A 2 8", "R6C 1 1"}, Lineas(Detalle.CargarDetalles("96300003")))
            Detalle.EliminarTodos("96300003")
            Assert.Equal(0, Detalle.CargarDetalles("96300003").Rows.Count)

            ' UltimaInsertada on a FacturasT is expected to return this Facturas number, which is
            ' written to TBLFACTURAS and deleted in Finally.
            Call New Facturas With {.Numero = "96300009", .Fecha = #6/3/2030#, .Vencimiento = #6/3/2030#, .FechaCreacion = #6/3/2030#}.InsertarEncabezado()
            Assert.Equal(96300009, Factura.UltimaInsertada())
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURASTMP WHERE NIT = 'N82'", "DELETE FROM TBLDETALLESFACTURASTMP WHERE NUMERO = '96300003'", "DELETE FROM TBLFACTURAS WHERE NUMERO = '96300009'")
        End Try
    End Sub

    <Fact>
    Public Sub LaCarteraSeOrganizaDesdeLasFacturas()
        Try
            Dim Factura As New FacturasT
            ' Here Registrar needs an explicit InsertarEncabezado, because Nueva in this file only
            ' builds the object.
            Ventas.ComprobarCartera(Sub(Numero, Mes) Nueva(Numero, "N83", Mes).InsertarEncabezado(), AddressOf Factura.OrganizarCartera, AddressOf Factura.OrganizarCarteraMayo,
                                    AddressOf Factura.OrganizarCarteraJ, AddressOf Factura.OrganizarCarteraJulio, AddressOf Factura.OrganizarCartera464748)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLFACTURASTMP WHERE NIT = 'N83'")
        End Try
    End Sub

    <Fact>
    Public Sub ElCierreDeNoviembreLlevaLoPendienteADiciembre()
        Ventas.ComprobarCierre(AddressOf New FacturasT().CerrarMesCorrectamente)
    End Sub

End Class
