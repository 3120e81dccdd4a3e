Imports System.Configuration
Imports System.Threading

<Collection("BaseDatos")>
Public Class ProcesosTests

    ''' <summary>
    ''' Builds a company record for March 2026 without saving it; its Nit is 800 followed by the
    ''' code.
    ''' </summary>
    Private Shared Function Empresa(ByVal Codigo As String, ByVal Nombre As String) As Procesos
        Return New Procesos With {.Codigo = Codigo, .Nombre = Nombre, .Nit = "800" & Codigo, .Motor = "1", .Mes = "03", .Año = "2026"}
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaEmpresas()
        Empresa("P1", "Panaderia La Espiga").Insertar()
        Empresa("P2", "Papeleria El Lapiz").Insertar()
        Dim Proceso As New Procesos
        Assert.True(Proceso.ValidarExistencia("P1"))

        ' CargarBanco loads the company row by its code, and Modificar keeps fields such as Motor
        ' that were not changed.
        Proceso.CargarBanco("P1")
        Proceso.Direccion = "Carrera 7 # 12-30"
        Proceso.Modificar("P1")
        Dim Cargado As New Procesos
        Cargado.CargarBanco("P1")
        Assert.Equal("Carrera 7 # 12-30", Cargado.Direccion)
        Assert.Equal("1", Cargado.Motor)

        ' ListarPorLetra matches a name prefix (both names start with Pa), ListarPorNombre matches
        ' a word inside the name, and ListarPorCodigo returns nothing for an unknown code.
        Assert.Equal(2, Proceso.ListarPorLetra("Pa").Rows.Count)
        Assert.Equal("P2", Proceso.ListarPorNombre("Lapiz").Rows(0)("CODIGO_EMP"))
        Assert.Equal(0, Proceso.ListarPorCodigo("ZZ").Rows.Count)

        Proceso.Eliminar("P1")
        Proceso.Eliminar("P2")
        Assert.False(Proceso.ValidarExistencia("P1"))
    End Sub

    <Fact>
    Public Sub CreaLaBaseDeLaEmpresaConSuScriptYSuControlDeMes()
        Dim Proceso As Procesos = Empresa("77", "Confecciones Sol")
        Dim Total As Integer = -1, Ultimo As Integer = -1
        AddHandler Proceso.ProcesoIniciado, Sub(n) Total = n
        AddHandler Proceso.ActualizarInfo, Sub(i) Ultimo = i
        Dim Terminado As New ManualResetEvent(False)
        AddHandler Proceso.Finalizado, Sub() Terminado.Set()
        ' Cadena is the connection string of the company database GM77 that IniciarSubproceso
        ' creates.
        Dim Cadena As String = Proceso.ArmarCadena("GM77")
        Dim Control As New ControlMes
        Using Cajas As New Dialogos
            Proceso.IniciarSubproceso()
            ' The database exists only partway through the background run. Connection errors are
            ' therefore ignored, and ControlMes is polled every 250 ms, for up to 180 seconds,
            ' until the month can be read.
            Dim Limite As Date = Now.AddSeconds(180)
            Do
                Thread.Sleep(250)
                Try
                    Control.CargarMesAño(Cadena)
                Catch ex As SqlException
                End Try
            Loop Until Control.Mes IsNot Nothing OrElse Now > Limite
            ' Finalizado must still fire within 10 seconds, and Cajas.Cerrados must stay at 0,
            ' unlike the missing-script case below.
            Assert.True(Terminado.WaitOne(10000))
            Assert.Equal(0, Cajas.Cerrados)
        End Using

        Assert.Equal("03", Control.Mes)
        Assert.Equal("2026", Control.Año)
        Assert.Equal("1", Control.Version)
        Assert.Equal("202603", Control.AñoMesComienzo)
        ' Progress indexes start at 0, so the last one reported is one below the announced total;
        ' for a total of 5 it is 4.
        Assert.Equal(Total - 1, Ultimo)
        Assert.True(Proceso.ValidarExistencia("77"))
        ' The new database has its tables but no rows, as TBLBANCOS shows.
        Using Conexion As New SqlConnection(Cadena), Comando As New SqlCommand("SELECT COUNT(*) FROM TBLBANCOS", Conexion)
            Conexion.Open()
            Assert.Equal(0, CInt(Comando.ExecuteScalar()))
        End Using
        Proceso.Eliminar("77")
    End Sub

    <Fact>
    Public Sub SinScriptAvisaYNoCreaLaBase()
        Dim Cadena As New SqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString) With {.InitialCatalog = "GMSINSCRIPT"}
        Using Cajas As New Dialogos
            ' The script path does not exist, so CrearBD is expected to show one dialog and create
            ' nothing.
            Call New Procesos().CrearBD("/no/existe/db.sql", "GMSINSCRIPT")
            Assert.Equal(1, Cajas.Cerrados)
        End Using
        ' SQL Server error 4060 means the requested database cannot be opened, which confirms
        ' GMSINSCRIPT was never created.
        Dim Error4060 As SqlException = Assert.Throws(Of SqlException)(Sub() Call New SqlConnection(Cadena.ConnectionString).Open())
        Assert.Equal(4060, Error4060.Number)
    End Sub

End Class
