''' <summary>
''' Tests delivery notes, their lines and the inventory they move. Nueva and Linea insert a header
''' and a line. EstaEmpresa registers the test database itself as a company, so the PorBD methods,
''' which open a database by company code, read the same rows. Annulling a note, or deleting its
''' lines through the queue, is expected to give the quantities back to inventory. The Ventas
''' helpers set that inventory up, read it and clean it up. Each test deletes its rows by Nit and
''' number in a Finally block.
''' </summary>
<Collection("BaseDatos")>
Public Class RemisionesTests

    Private Shared Function Nueva(ByVal Numero As String, ByVal Nit As String) As Remisiones
        ' Every note is in month 203006, for warehouse B6, with value 500.
        Dim Remision As New Remisiones With {.Numero = Numero, .Mes = "203006", .Fecha = #6/3/2030#, .Vencimiento = #7/3/2030#, .FechaCreacion = #6/3/2030#,
            .Nit = Nit, .Bodega = "B6", .Valor = 500, .ClaveUsuario = "ANA"}
        Remision.InsertarEncabezado()
        Return Remision
    End Function

    Private Shared Function Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal) As Integer
        Return New DetallesRemisiones With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Articulo " & Referencia, .Cantidad = Cantidad, .Valor = 100, .Ccostos = "CC"}.InsertarDetalle()
    End Function

    ''' <summary>Registers this test database as a company, so that the ...PorBD calls open it by its code.</summary>
    Private Shared Function EstaEmpresa() As String
        Dim Cadena As New SqlConnectionStringBuilder(System.Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString)
        ' The code is the catalog name minus its first two characters, so a catalog named GM62
        ' gives 62. The login and password come from the same connection string.
        Dim Empresa As New Empresas With {.Codigo = Cadena.InitialCatalog.Substring(2), .Nombre = "Empresa de prueba", .Loginbd = Cadena.UserID, .Passwordbd = Cadena.Password}
        Empresa.Insertar()
        Return Empresa.Codigo
    End Function

    <Fact>
    Public Sub RegistraModificaCargaYListaRemisionesTambienDesdeOtraEmpresa()
        Dim Codigo As String = EstaEmpresa()
        Try
            Dim Remision As Remisiones = Nueva("96500001", "N51")
            Nueva("96500002", "N51")
            Assert.True(Remision.ValidarExistencia("96500002"))
            Assert.False(Remision.ValidarExistencia("96599999"))
            Remision.Observaciones = "Despachar en la manana"
            ' Only Observaciones changes on the object that inserted 96500001; the reload shows
            ' its Nit is kept.
            Remision.ModificarEncabezado("96500001")
            Dim Cargada As New Remisiones
            Cargada.CargarEncabezado("96500001")
            Assert.Equal({"N51", "Despachar en la manana"}, {Cargada.Nit, Cargada.Observaciones})
            Assert.Equal(2, Remision.ListarPorNit("N51").Rows.Count)
            Assert.Equal({"96500001", "96500002"}, Remision.ListarPorNumero("965000").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Numero"))))
            ' An empty number fragment lists every note, the same count as ListarTodos.
            Assert.Equal(Remision.ListarPorNumero("").Rows.Count, Remision.ListarTodos().Rows.Count)

            Linea("96500002", "R6A", 4)
            ' The PorBD calls go through the company code but reach this same database, so they
            ' see the rows just written.
            Assert.True(Remision.ValidarExistenciaPorBD("96500002", Codigo))
            Assert.False(Remision.ValidarExistenciaPorBD("96599999", Codigo))
            Dim DeOtra As New Remisiones
            DeOtra.CargarEncabezadoPorBD("96500001", Codigo)
            Assert.Equal("Despachar en la manana", DeOtra.Observaciones)
            Assert.Equal("R6A", New DetallesRemisiones().CargarDetallesPorBD("96500002", Codigo).Rows.Cast(Of DataRow).Single()("Referencia"))
        Finally
            Call New Empresas().Eliminar(Codigo)
            ' The company is removed first, and the raw deletes run even when an assert fails.
            Ventas.Ejecutar("DELETE FROM TBLREMISIONES WHERE Nit = 'N51'", "DELETE FROM TBLDETALLESREMISIONES WHERE Numero = '96500002'")
        End Try
    End Sub

    <Fact>
    Public Sub AnularDevuelveLasCantidadesAlInventario()
        Ventas.Surtir("R6A", 10, 5)
        Try
            Dim Remision As Remisiones = Nueva("96500003", "N52")
            Linea("96500003", "R6A", 2)
            Linea("96500003", "R6B", 1)
            ' Annulling gives back the units of both lines: R6A sold drops from the 5 passed to
            ' Surtir to 5 - 2 = 3. The header stays and is marked annulled.
            Remision.Eliminar("96500003")
            Assert.Equal(3D, Ventas.Vendidas("R6A"))
            Assert.Equal({"R6A 3 4 5 2 0 7", "R6B 3 4 0 1 0 1"}, Ventas.HistorialVenta("96500003"))
            Dim Cargada As New Remisiones
            Cargada.CargarEncabezado("96500003")
            Assert.True(Cargada.Anulado)
        Finally
            Ventas.Ejecutar("DELETE FROM TBLREMISIONES WHERE Nit = 'N52'", "DELETE FROM TBLDETALLESREMISIONES WHERE Numero = '96500003'")
            Ventas.BorrarInventario("96500003")
        End Try
    End Sub

    <Fact>
    Public Sub LasLineasSeCarganModificanYAlBorrarseDevuelvenInventario()
        Ventas.Surtir("R6A", 10, 6)
        Try
            Nueva("96500004", "N53")
            Dim Primera As Integer = Linea("96500004", "R6A", 3)
            Linea("96500004", "R6C", 1)
            Dim Detalle As New DetallesRemisiones
            Assert.Equal(2, Detalle.CargarDetalles("96500004").Rows.Count)
            Assert.Equal(0, Detalle.CargarDetalles("96599999").Rows.Count)
            Detalle.CargarDetalle(Primera)
            Assert.Equal("Articulo R6A", Detalle.Descripcion)
            Detalle.Cantidad = 4
            ' The line grows from 3 to 4 before deletion, and the deletion gives back the current
            ' 4, so R6A sold goes from 6 to 2.
            Detalle.Modificar(Primera)
            Detalle.AgregarDetalleEliminar(Primera)
            Detalle.Eliminar("LUIS")

            ' Only the deleted line goes; the R6C line stays.
            Assert.Equal({"R6C"}, Detalle.CargarDetalles("96500004").Rows.Cast(Of DataRow).Select(Function(Fila) CStr(Fila("Referencia"))))
            Assert.Equal(2D, Ventas.Vendidas("R6A"))
            Assert.Equal({"R6A 3 3 4 4 0 8"}, Ventas.HistorialVenta("96500004"))
        Finally
            Ventas.Ejecutar("DELETE FROM TBLREMISIONES WHERE Nit = 'N53'", "DELETE FROM TBLDETALLESREMISIONES WHERE Numero = '96500004'")
            Ventas.BorrarInventario("96500004")
        End Try
    End Sub

End Class
