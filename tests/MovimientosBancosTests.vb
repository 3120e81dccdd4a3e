''' <summary>
''' Runs a bank movement through insert, load by Id, update and hard delete. A bank with code MB7 is
''' created first and removed in Finally, so it never outlives the test. Rows are picked out of the
''' full listing with DataTable.Select, filtered on the bank and sorted by Id. That makes the first
''' row the deposit and the second the cheque.
''' </summary>
<Collection("BaseDatos")>
Public Class MovimientosBancosTests

    <Fact>
    Public Sub RegistraModificaCargaYEliminaMovimientos()
        Call New Bancos With {.Codigo = "MB7", .Nombre = "Banco Movimientos", .NumeroCuenta = "7", .CuentaContable = "111005"}.Insertar()
        Try
            Call New MovimientosBancos With {.Fecha = #5/3/2024#, .Mes = "20245", .Banco = "MB7", .Entrada = 1500, .Descripcion = "Consignacion", .Documento = "RC770001"}.Insertar()
            Call New MovimientosBancos With {.Fecha = #5/4/2024#, .Mes = "20245", .Banco = "MB7", .Salida = 400, .Descripcion = "Cheque 12", .Documento = "CE9"}.Insertar()
            Dim Movimiento As New MovimientosBancos
            Dim Filas As DataRow() = Movimiento.ListarTodos().Select("Banco = 'MB7'", "Id")
            ' The cheque never set Entrada, so it is expected to come back as 0.
            Assert.Equal({1500D, 0D}, Filas.Select(Function(Fila) CDec(Fila("Entrada"))))
            Dim Id As Integer = CInt(Filas(1)("Id"))

            Movimiento.CargarBanco(Id)
            Assert.Equal(Id, Movimiento.Id)
            Assert.Equal("Cheque 12", Movimiento.Descripcion)
            Movimiento.Salida = 450
            Movimiento.Modificar(CStr(Id))
            Dim Cargado As New MovimientosBancos
            Cargado.CargarBanco(Id)
            Assert.Equal(450D, Cargado.Salida)
            Assert.Equal(#5/4/2024#, Cargado.Fecha)
            ' ListarPorCodigo is expected to carry the bank's NOMBRE, which the movement fields do
            ' not hold.
            Assert.Equal("Banco Movimientos", Movimiento.ListarPorCodigo("MB7").Rows(0)("NOMBRE"))

            For Each Fila As DataRow In Filas
                Movimiento.Eliminar(CInt(Fila("Id")))
            Next
            Assert.False(Movimiento.ValidarExistencia(Id))
            ' Unlike the voided documents, movements are expected to be gone from the table.
            Assert.Equal(0, Movimiento.ListarTodos().Select("Banco = 'MB7'").Length)
        Finally
            Call New Bancos().Eliminar("MB7")
        End Try
    End Sub

End Class
