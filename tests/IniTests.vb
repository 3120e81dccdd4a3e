''' <summary>
''' Tests Ini, which reads and writes the company row of TBLINICIO through the second connection
''' string, and its listing of companies by name prefix. Preparar empties the table and inserts one
''' row with a parameterised command before loading it, so each test starts from one known row.
''' </summary>
<Collection("BaseDatos")>
Public Class IniTests

    ''' <summary>The company row of TBLINICIO that the tests lock and unlock, unlocked (0) at first.</summary>
    Private Shared Function Preparar(ByVal Nit As String) As Ini
        Dim Cadena As String = Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString2").ConnectionString
        ' Emptying the table first means CargarIni can only find the row inserted next.
        BaseDatos.Ejecutar(Cadena, "DELETE FROM TBLINICIO")
        Using Conexion As New SqlConnection(Cadena), Comando As New SqlCommand("INSERT INTO TBLINICIO (Nit, Valor) VALUES (@nit, 0)", Conexion)
            Comando.Parameters.AddWithValue("@nit", Nit)
            Conexion.Open()
            Comando.ExecuteNonQuery()
        End Using
        Dim Inicio As New Ini
        Inicio.CargarIni()
        Return Inicio
    End Function

    <Fact>
    Public Sub CargaYModificaElValorDeInicio()
        Dim Inicio As Ini = Preparar("800100200")
        Assert.Equal("800100200", Inicio.Nit)
        Assert.Equal(0, Inicio.Valor)
        Inicio.Modificar("800100200", 7)
        Inicio.CargarIni()
        Assert.Equal(7, Inicio.Valor)
    End Sub

    <Fact>
    Public Sub ElServicioDeLicenciasBloqueaYNuncaDesbloquea()
        Dim Inicio As Ini = Preparar("800100201")
        Inicio.Lock()
        Inicio.CargarIni()
        ' Lock sets the value to 1.
        Assert.Equal(1, Inicio.Valor)

        Inicio.UnLock()
        Inicio.CargarIni()
        ' After UnLock the value stays at 1, as the test name expects.
        Assert.Equal(1, Inicio.Valor)
    End Sub

    <Fact>
    Public Sub ListaLasEmpresasPorLetra()
        For Each Datos As String() In {New String() {"L1", "Lacteos del Norte"}, New String() {"L2", "Lavanderia Central"}, New String() {"L3", "Muebles Rojas"}}
            Call New Empresas With {.Codigo = Datos(0), .Nombre = Datos(1)}.Insertar()
        Next
        Try
            ' The prefix La matches the first two names only.
            Assert.Equal(2, New Ini().ListarPorLetra("La").Rows.Count)
        Finally
            For Each Codigo As String In {"L1", "L2", "L3"}
                Call New Empresas().Eliminar(Codigo)
            Next
        End Try
    End Sub

End Class
