''' <summary>
''' Exercises special exits in warehouse SE: a shared helper inserts a header, takes the number the
''' database gave it and adds its lines. The tests then reload, edit, list, annul and strip those
''' exits. The annulment and line-removal tests first seed a kardex row with the Kardex helper and
''' read it back with Existencias and Historial. Each expected figure is therefore the seeded
''' quantity adjusted by what the exit gives back.
''' </summary>
<Collection("BaseDatos")>
Public Class SalidasEspecialesTests

    ''' <summary>A header in warehouse SE, numbered by the database, with one line a reference.</summary>
    Private Shared Function Salida(ByVal Mes As String, ByVal ParamArray Lineas() As Object) As String
        Dim Encabezado As New SalidasEspeciales With {.Mes = Mes, .Fecha = Today, .Bodega = "SE", .FechaCreacion = Today, .ClaveUsuario = "ana",
                                                      .PlanProd = "0", .Cliente = "C1", .Vendedor = "V1", .PuestoTrabajo = "P1", .Observaciones = "Salida " & Mes}
        Encabezado.InsertarEncabezado()
        Dim Numero As String = Encabezado.UltimaInsertada()
        ' Lineas alternates reference and quantity, so it must come in pairs: with an odd count
        ' the last Lineas(i + 1) is out of range and throws.
        For i As Integer = 0 To Lineas.Length - 1 Step 2
            Call New DetallesSalidasEspeciales With {.Numero = Numero, .Referencia = Lineas(i), .Descripcion = "Linea", .Cantidad = Lineas(i + 1), .Ccostos = "CC", .Valor = 500}.InsertarDetalle()
        Next
        Return Numero
    End Function

    <Fact>
    Public Sub RegistraNumeraCargaModificaYListaSalidas()
        Dim Primera As String = Salida("209201", "SE1", 2D, "SE2", 3D)
        Dim Segunda As String = Salida("209201", "SE1", 1D)
        ' Both headers are numbered by the database in sequence, so the second is one above the
        ' first, and UltimaInsertada2 on the given connection must report that same latest number.
        Assert.Equal(CInt(Primera) + 1, CInt(Segunda))
        Assert.Equal(CInt(Segunda), New SalidasEspeciales().UltimaInsertada2(CapaDatos.Conectar.Conexion))
        Assert.False(New SalidasEspeciales().ValidarExistencia("999999"))

        Dim Encabezado As New SalidasEspeciales
        Encabezado.CargarEncabezado(Primera)
        Assert.Equal("C1", Encabezado.Cliente)
        Encabezado.Cliente = "C2"
        Encabezado.PuestoTrabajo = "P9"
        Encabezado.ModificarEncabezado(Primera)
        Dim Cargada As New SalidasEspeciales
        Cargada.CargarEncabezado(Primera)
        Assert.Equal("C2", Cargada.Cliente)
        Assert.Equal("P9", Cargada.PuestoTrabajo)
        Assert.Equal(Segunda, New SalidasEspeciales().ListarTodos().Rows(0)("NUMERO").ToString())
        ' The Select keeps only the row whose NUMERO equals Primera, so the check holds whatever
        ' other rows ListarPorNumero returns.
        Assert.Equal(1, New SalidasEspeciales().ListarPorNumero(Primera).Select("NUMERO = " & Primera).Length)

        Dim Lineas As DataTable = New DetallesSalidasEspeciales().CargarDetalles(Primera)
        Assert.Equal(2, Lineas.Rows.Count)
        Dim Linea As New DetallesSalidasEspeciales
        Linea.CargarDetalle(Lineas.Rows(1)("ID"))
        Assert.Equal("SE2", Linea.Referencia)
        Linea.Cantidad = 7
        Linea.Modificar(Linea.Id)
        Assert.Equal(7D, CDec(New DetallesSalidasEspeciales().CargarDetalles(Primera).Rows(1)("CANTIDAD")))
    End Sub

    <Fact>
    Public Sub AnularUnaSalidaDevuelveSusLineasAlKardexYLoDejaEnElHistorial()
        Producto("SE3")
        Kardex("SE", "209202", "SE3", 40, Salidas:=10)
        Dim Numero As String = Salida("209202", "SE3", 4D, "SE4", 6D)

        Call New SalidasEspeciales().Eliminar(Numero, "luis")

        ' Worked numbers: SE3 was seeded with 10 special exits, and annulling gives back its
        ' 4-unit line, which leaves 6.
        Assert.Equal(6D, Existencias("SE", "209202", "SE3").SalidasEspeciales)
        Dim Filas As DataTable = Historial(Numero, 9)
        Assert.Equal(2, Filas.Rows.Count)
        ' The first history row is SE3: 40 in stock less 10 exits is 30, and the 4 returned make
        ' 34. The second row is SE4, which this test never seeds, and it ends at its 6 units.
        Assert.Equal(30D, CDec(Filas.Rows(0)("SaldoInicial")))
        Assert.Equal(4D, CDec(Filas.Rows(0)("Suma")))
        Assert.Equal(34D, CDec(Filas.Rows(0)("SaldoFinal")))
        Assert.Equal(6D, CDec(Filas.Rows(1)("SaldoFinal")))
        Dim Anulada As New SalidasEspeciales
        Anulada.CargarEncabezado(Numero)
        Assert.True(Anulada.Anulado)
    End Sub

    <Fact>
    Public Sub QuitarLineasDevuelveSuCantidadAlKardexYLasBorra()
        Kardex("SE", "209203", "SE5", 30, Salidas:=12)
        Dim Numero As String = Salida("209203", "SE5", 5D, "SE6", 3D)
        Dim Lineas As DataTable = New DetallesSalidasEspeciales().CargarDetalles(Numero)

        Dim Detalle As New DetallesSalidasEspeciales
        For Each Linea As DataRow In Lineas.Rows
            Detalle.AgregarDetalleEliminar(Linea("ID"))
        Next
        Detalle.Eliminar()

        ' SE5 was seeded with 30 in stock and 12 special exits, so removing its 5-unit line leaves
        ' 7; the pending list is expected to be empty after Eliminar.
        Assert.Equal(7D, Existencias("SE", "209203", "SE5").SalidasEspeciales)
        Assert.Empty(Detalle.DetallesEliminados)
        Assert.Equal(0, Detalle.CargarDetalles(Numero).Rows.Count)
    End Sub

End Class
