''' <summary>
''' Covers goods-received entries in two forms. One form has headers with lines, keyed by Numero and
''' tied to an invoice. The other is a separate set of methods that keep only an observation, a
''' state and a user. The last test seeds purchase kardex rows through the ComprasTests helpers,
''' then checks what cancelling an entry takes out of them and writes to the history.
''' </summary>
<Collection("BaseDatos")>
Public Class EntradasMercanciaTests

    Private Shared Sub Registrar(ByVal Numero As String, ByVal Nit As String)
        Call New EntradasMercancia With {.Numero = Numero, .Mes = "01", .Fecha = Today, .Vencimiento = Today, .FechaCreacion = Now, .Nit = Nit,
            .Factura = "FE" & Numero, .Bodega = "BE8", .Valor = 600, .Iva = 114, .ClaveUsuario = "ana"}.InsertarEncabezado()
    End Sub

    Private Shared Sub Linea(ByVal Numero As String, ByVal Referencia As String, ByVal Cantidad As Decimal)
        Call New DetallesEntradasMercancia With {.Numero = Numero, .Referencia = Referencia, .Descripcion = "Cable " & Referencia, .Valor = 20,
            .Cantidad = Cantidad, .Ccostos = "CC8", .UnidadMedida = "MT", .Serie = "S1", .Rollo = 3}.InsertarDetalle()
    End Sub

    <Fact>
    Public Sub RegistraModificaYBuscaEntradasConSusLineas()
        Registrar("EM81", "NIT91")
        Registrar("EM82", "NIT91")
        Linea("EM81", "RE81", 12)
        Linea("EM81", "RE82", 5)
        Dim Entrada As New EntradasMercancia
        Assert.True(Entrada.ValidarExistencia("EM82"))
        Assert.False(Entrada.ValidarExistencia("EM89"))

        Entrada.CargarEncabezado("EM81")
        Entrada.Valor = 650
        Entrada.ModificarEncabezado("EM81")
        Dim Cargada As New EntradasMercancia
        Cargada.CargarEncabezado("EM81")
        Assert.Equal(650D, Cargada.Valor)
        ' Only Valor changed; Factura keeps the value built from the number.
        Assert.Equal("FEEM81", Cargada.Factura)

        Assert.Equal(2, Entrada.ListarPorNit("NIT91").Rows.Count)
        Assert.Equal(2, Entrada.ListarPorNumero("EM8").Rows.Count)
        Assert.Equal(2, Entrada.ListarTodos().Select("Nit = 'NIT91'").Length)

        Dim Detalle As New DetallesEntradasMercancia
        Dim Lineas As DataTable = Detalle.CargarDetalles("EM81")
        Assert.Equal(2, Lineas.Rows.Count)
        Detalle.CargarDetalle(Lineas.Rows(0)("Id"))
        Detalle.Cantidad = 10
        ' CargarDetalle filled Detalle.Id, so the update goes to the same line.
        Detalle.Modificar(Detalle.Id)
        Dim Leida As New DetallesEntradasMercancia
        Leida.CargarDetalle(Detalle.Id)
        Assert.Equal(10D, Leida.Cantidad)
        Assert.Equal("S1", Leida.Serie)

        Leida.AgregarDetalleEliminar(Lineas.Rows(1)("Id"))
        ' Removing the queued second line leaves only the updated one.
        Leida.Eliminar()
        Assert.Equal(1, Detalle.CargarDetalles("EM81").Rows.Count)
    End Sub

    <Fact>
    Public Sub RegistraCargaModificaYAnulaEntradasConObservacion()
        Call New EntradasMercancia With {.Numero = "EN84", .Fecha = Today, .Observacion = "Rollos", .Estado = 1, .Usuario = "ana"}.Insertar()
        Call New EntradasMercancia With {.Numero = "EN85", .Fecha = Today, .Observacion = "Bobinas", .Estado = 1, .Usuario = "luis"}.Insertar()
        Dim Entrada As New EntradasMercancia
        Entrada.Cargar("EN84")
        Entrada.Observacion = "Rollos de cable"
        Entrada.Modificar("EN84")
        ' Anular sets Estado to 0 and keeps the row, as the reload of EN85 shows.
        Entrada.Anular("EN85")

        Dim Cargada As New EntradasMercancia
        Cargada.Cargar("EN84")
        Assert.Equal("Rollos de cable", Cargada.Observacion)
        Assert.Equal(1, Cargada.Estado)
        Cargada.Cargar("EN85")
        Assert.Equal(0, Cargada.Estado)
        Assert.Equal("luis", Cargada.Usuario)
        ' The caller supplies the wildcard in the pattern, so EN8% finds both EN84 and EN85.
        Assert.Equal(2, Entrada.CargarEntradas("EN8%").Rows.Count)
        Assert.Equal(1, Entrada.CargarEntradasPorCodigo("EN84").Rows.Count)
        Assert.Equal(0, Entrada.ValidarPedido("EN84"))
    End Sub

    <Fact>
    Public Sub AnularUnaEntradaDescuentaSusLineasDelKardexYLasRegistraEnElHistorial()
        ComprasTests.Kardex("BE8", "RE83", 10, 15)
        Registrar("EM93", "NIT92")
        Linea("EM93", "RE83", 3)
        Linea("EM93", "RE84", 2)

        ' RE83 starts from 10 and 15, 25 in all. Cancelling its 3-unit line leaves 12 in the
        ' purchases column and writes a history row that goes from 25 to 22.
        Call New EntradasMercancia().Eliminar("EM93")

        Assert.Equal(12D, ComprasTests.ComprasKardex("BE8", "RE83"))
        ' RE84 had no kardex row. The helper is expected to read -1 for it, while its history row
        ' runs from 0 to -2.
        Assert.Equal(-1D, ComprasTests.ComprasKardex("BE8", "RE84"))
        Dim Filas As DataTable = ComprasTests.Historial("EM93")
        Assert.Equal(2, Filas.Rows.Count)
        Assert.Equal(New Object() {"25", 25D, 3D, 22D}, New Object() {Filas.Rows(0)("Modulo"), Filas.Rows(0)("SaldoInicial"), Filas.Rows(0)("Resta"), Filas.Rows(0)("SaldoFinal")})
        Assert.Equal(New Object() {0D, 2D, -2D}, New Object() {Filas.Rows(1)("SaldoInicial"), Filas.Rows(1)("Resta"), Filas.Rows(1)("SaldoFinal")})
        Dim Entrada As New EntradasMercancia
        Entrada.CargarEncabezado("EM93")
        ' The header stays, flagged as cancelled.
        Assert.True(Entrada.Anulado)
    End Sub

End Class
