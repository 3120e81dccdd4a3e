''' <summary>
''' What the inventory tests set up and read straight in the company database that the entities
''' use (Conectar.Conexion): products, stock ledger rows and the rows a job wrote.
''' </summary>
Friend Module Inventario

    ''' <summary>The rows the SQL returns; its values are given as @0, @1...</summary>
    Function Tabla(ByVal Sql As String, ByVal ParamArray Valores() As Object) As DataTable
        ' Both objects are disposed at the end of the block. Fill opens the closed connection and
        ' closes it again.
        Using Conexion As New SqlConnection(CapaDatos.Conectar.Conexion), Comando As New SqlCommand(Sql, Conexion)
            For i As Integer = 0 To Valores.Length - 1
                ' Values bind by position, so @0 is the first value passed. AddWithValue infers
                ' the SQL type from each value.
                Comando.Parameters.AddWithValue("@" & i, Valores(i))
            Next
            Dim Filas As New DataTable
            ' Also used for INSERT statements, where Fill just returns an empty table.
            Call New SqlDataAdapter(Comando).Fill(Filas)
            Return Filas
        End Using
    End Function

    ''' <summary>
    ''' Products go in under cost centre CC unless told otherwise, the same centre Kardex and
    ''' Existencias use.
    ''' </summary>
    Sub Producto(ByVal Referencia As String, Optional ByVal Ccostos As String = "CC")
        Tabla("INSERT INTO TBLPRODUCTOS (REFERENCIA, NOMBRE, CCOSTOS) VALUES (@0, @1, @2)", Referencia, "Producto " & Referencia, Ccostos)
    End Sub

    ''' <summary>A ledger row of cost centre CC, written by Movimientos itself.</summary>
    Sub Kardex(ByVal Bodega As String, ByVal Mes As String, ByVal Referencia As String, ByVal SaldoInicial As Decimal, Optional ByVal Entradas As Decimal = 0, Optional ByVal Salidas As Decimal = 0, Optional ByVal Ventas As Decimal = 0)
        ' Fields that are not given, such as Compras, keep their defaults.
        Call New Movimientos With {.Bodega = Bodega, .Mes = Mes, .Ccostos = "CC", .Referencia = Referencia, .SaldoInicial = SaldoInicial,
                                   .EntradasEspeciales = Entradas, .SalidasEspeciales = Salidas, .Ventas = Ventas, .FechaUltimaCompra = Today}.Insertar()
    End Sub

    ''' <summary>
    ''' The function name serves as the return variable. The assert fails the test here if the row
    ''' is missing, instead of returning an empty object.
    ''' </summary>
    Function Existencias(ByVal Bodega As String, ByVal Mes As String, ByVal Referencia As String) As Movimientos
        Existencias = New Movimientos
        Assert.True(Existencias.ValidarExistencia(Bodega, Mes, "CC", Referencia))
    End Function

    ''' <summary>The stock history rows of a document, by warehouse and reference.</summary>
    Function Historial(ByVal Numero As String, ByVal Modulo As Integer) As DataTable
        ' Modulo is passed as text. Ordering by Referencia then Bodega makes row indexes
        ' predictable in the asserts.
        Return Tabla("SELECT * FROM TBLHISTORIALMOVIMIENTOS WHERE Numero = @0 AND Modulo = @1 ORDER BY Referencia, Bodega", Numero, CStr(Modulo))
    End Function

End Module

<Collection("BaseDatos")>
Public Class MovimientosTests

    <Fact>
    Public Sub RegistraCargaYModificaLasFilasDelKardex()
        Producto("MV1")
        Producto("MV2")
        Call New Movimientos With {.Bodega = "MV", .Mes = "209001", .Ccostos = "CC", .Referencia = "MV1", .SaldoInicial = 100, .Compras = 40,
                                   .EntradasEspeciales = 5, .Ventas = 30, .SalidasEspeciales = 15, .FechaUltimaCompra = Today}.Insertar()
        Kardex("MV", "209001", "MV2", 10)

        Dim Fila As New Movimientos
        Assert.True(Fila.ValidarExistencia("MV", "209001", "CC", "MV1"))
        Assert.Equal(40D, Fila.Compras)
        ' 30 + 20 = 50, written back through Modificar.
        Fila.Ventas += 20
        Fila.Modificar("MV", "209001", "CC", "MV1")

        ' A failed lookup returns False but leaves Fila's fields as they were, so Ventas still
        ' reads 50.
        Assert.False(Fila.ValidarExistencia("MV", "209001", "CC", "ZZ"))
        Assert.Equal(50D, Fila.Ventas)
        ' Each call loads a fresh object, so these values come from the database.
        Assert.Equal(50D, Existencias("MV", "209001", "MV1").Ventas)
        Assert.Equal(15D, Existencias("MV", "209001", "MV1").SalidasEspeciales)
        Assert.Equal(10D, Existencias("MV", "209001", "MV2").SaldoInicial)
    End Sub

    <Fact>
    Public Sub ElSaldoEsLoQueEntraMenosLoQueSaleDeUnProductoEnSuBodegaYMes()
        Producto("MV3")
        Call New Movimientos With {.Bodega = "MV", .Mes = "209002", .Ccostos = "CC", .Referencia = "MV3", .SaldoInicial = 100, .Compras = 40,
                                   .EntradasEspeciales = 5, .Ventas = 30, .SalidasEspeciales = 15, .FechaUltimaCompra = Today}.Insertar()
        Kardex("MW", "209002", "MV3", 7)
        Kardex("MV", "209002", "MV9", 8) ' no such product

        Dim Saldos As New Movimientos
        ' MV3 in MV gives 100 + 40 + 5 − 30 − 15 = 100. The saldo is the initial balance plus
        ' purchases and special inflows, minus sales and special outflows.
        Assert.Equal(100D, Saldos.CargarKardexSaldosPorBodegaB("209002", "MV3", "MV"))
        Assert.Equal(7D, Saldos.CargarKardexSaldosPorBodegaB("209002", "MV3", "MW"))
        ' With no row for that month the result is 0.
        Assert.Equal(0D, Saldos.CargarKardexSaldosPorBodegaB("209003", "MV3", "MV"))
        ' MV9 has a ledger row but the result is 0, so a row only counts if its product exists.
        Assert.Equal(0D, Saldos.CargarKardexSaldosPorBodegaB("209002", "MV9", "MV"))
    End Sub

    <Fact>
    Public Sub ElHistorialGuardaCadaMovimientoComoSeDio()
        For Each Referencia As String In {"HM1", "HM2"}
            ' The test supplies SaldoFinal as 50 + 0 − 12 = 38, and the row is expected back
            ' exactly as given.
            Call New HistorialMovimientos With {.Usuario = "ana", .Fecha = Today, .Numero = "HM", .Modulo = "8", .Proceso = "4", .Referencia = Referencia,
                                                .Bodega = "B1", .SaldoInicial = 50, .Suma = 0, .Resta = 12, .SaldoFinal = 38, .Lote = "L1", .Rollo = 3}.Insertar()
        Next

        Dim Filas As DataTable = Historial("HM", 8)
        Assert.Equal(2, Filas.Rows.Count)
        ' Rows come ordered by Referencia, so HM2 is second.
        Assert.Equal("HM2", Filas.Rows(1)("Referencia"))
        Assert.Equal(12D, CDec(Filas.Rows(1)("Resta")))
        Assert.Equal(38D, CDec(Filas.Rows(1)("SaldoFinal")))
        Assert.Equal("ana", Filas.Rows(0)("Usuario"))
    End Sub

End Class
