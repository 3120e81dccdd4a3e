''' <summary>
''' Checks production stock balances and the total of special outflows per reference, warehouse and
''' month. A balance is keyed by warehouse, month, cost centre, reference, lot and roll.
''' ValidarExistencia both reports whether the keyed row exists and loads its fields into the
''' object, which the asserts then read. The second test builds outflow headers and lines so that
''' only some of them match the queried combination.
''' </summary>
<Collection("BaseDatos")>
Public Class MovimientosProduccionTests

    ''' <summary>
    ''' Builds the row but does not insert it, so a caller can change fields before calling
    ''' Insertar.
    ''' </summary>
    Private Shared Function Saldo(ByVal Referencia As String, ByVal Rollo As Integer, ByVal SaldoInicial As Decimal) As MovimientosProduccion
        Return New MovimientosProduccion With {.Bodega = "MP1", .Mes = "2024-08", .Ccostos = "C1", .Referencia = Referencia, .Lote = "L1",
            .Rollo = Rollo, .SaldoInicial = SaldoInicial, .CostoInicial = 1200, .Compras = 30, .SalidasEspeciales = 4,
            .CostoPonderadoFinal = 1250, .ProveedorUltimaCompra = 900123, .FechaUltimaCompra = #8/5/2024#}
    End Function

    <Fact>
    Public Sub RegistraYModificaSaldosPorRollo()
        Saldo("MPTELA", 1, 100).Insertar()
        Saldo("MPTELA", 2, 60).Insertar()
        Dim Mov As New MovimientosProduccion
        ' ValidarExistencia also fills Mov with roll 2's values, which the following asserts read.
        Assert.True(Mov.ValidarExistencia("MP1", "2024-08", "C1", "MPTELA", "L1", 2))
        Assert.Equal(60D, Mov.SaldoInicial)
        Assert.Equal(1250D, Mov.CostoPonderadoFinal)
        Assert.Equal(900123D, Mov.ProveedorUltimaCompra)
        Assert.Equal(30D, Mov.Compras)

        Mov.Ventas = 15
        Mov.ValorVentas = 18000
        Mov.Modificar("MP1", "2024-08", "C1", "MPTELA", "L1", 2)
        Dim Cargado As New MovimientosProduccion
        Assert.True(Cargado.ValidarExistencia("MP1", "2024-08", "C1", "MPTELA", "L1", 2))
        Assert.Equal(15D, Cargado.Ventas)
        Assert.Equal(18000D, Cargado.ValorVentas)
        Assert.Equal(#8/5/2024#, Cargado.FechaUltimaCompra)
        ' Roll 1 still holds 100, so the update was limited to its own roll. This load also leaves
        ' roll 1's values in Cargado.
        Assert.True(Cargado.ValidarExistencia("MP1", "2024-08", "C1", "MPTELA", "L1", 1))
        Assert.Equal(100D, Cargado.SaldoInicial)
        Assert.False(Cargado.ValidarExistencia("MP1", "2024-08", "C1", "MPTELA", "L1", 3))

        ' Lote and Rollo are written from the fields, so Modificar can move a balance to another roll
        Cargado.Rollo = 3
        ' Cargado still carries roll 1's fields from its last load, so the row found under roll 1
        ' is rewritten with Rollo 3 and its SaldoInicial of 100.
        Cargado.Modificar("MP1", "2024-08", "C1", "MPTELA", "L1", 1)
        Assert.False(Mov.ValidarExistencia("MP1", "2024-08", "C1", "MPTELA", "L1", 1))
        Assert.True(Mov.ValidarExistencia("MP1", "2024-08", "C1", "MPTELA", "L1", 3))
        Assert.Equal(100D, Mov.SaldoInicial)
    End Sub

    <Fact>
    Public Sub TotalSalidasEspecialesSumaLasLineasDeLaReferenciaBodegaYMes()
        Dim Salidas As New List(Of Tuple(Of String, String, String, Decimal)) From {
            Tuple.Create("91001", "MPB1", "2024-09", 5D), Tuple.Create("91001", "MPB1", "2024-09", 2.5D),
            Tuple.Create("91002", "MPB1", "2024-10", 7D), Tuple.Create("91003", "MPB2", "2024-09", 11D)}
        ' The headers are numbered by the database: each label stands for the number it gave.
        Dim Numeros As New Dictionary(Of String, String)
        ' One header is made per distinct label, using the warehouse and month of that label's
        ' first tuple. Both 91001 tuples share these values.
        For Each Etiqueta As String In Salidas.Select(Function(S) S.Item1).Distinct()
            Dim S As Tuple(Of String, String, String, Decimal) = Salidas.First(Function(X) X.Item1 = Etiqueta)
            Dim Encabezado As New SalidasEspeciales With {.Bodega = S.Item2, .Mes = S.Item3, .Fecha = #9/1/2024#, .FechaCreacion = #9/1/2024#}
            Encabezado.InsertarEncabezado()
            Numeros(Etiqueta) = Encabezado.UltimaInsertada()
        Next
        For Each S As Tuple(Of String, String, String, Decimal) In Salidas
            Call New DetallesSalidasEspeciales With {.Numero = Numeros(S.Item1), .Referencia = "MPREF", .Cantidad = S.Item4}.InsertarDetalle()
        Next
        ' A line of another reference on a matching header, which the total must leave out.
        Call New DetallesSalidasEspeciales With {.Numero = Numeros("91001"), .Referencia = "MPOTRA", .Cantidad = 100}.InsertarDetalle()

        Dim Mov As New MovimientosProduccion
        ' Only the two MPREF lines on 91001 match, giving 5 + 2.5 = 7.5. The 7 on 91002 is another
        ' month, the 11 on 91003 is another warehouse, and the 100 is MPOTRA.
        Assert.Equal(7.5D, Mov.TotalSalidasEspeciales("MPREF", "MPB1", "2024-09"))
        ' A month with no outflows is expected to give 0 rather than fail.
        Assert.Equal(0D, Mov.TotalSalidasEspeciales("MPREF", "MPB1", "2024-11"))
    End Sub

End Class
