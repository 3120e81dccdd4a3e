Imports System.Configuration

''' <summary>
''' Checks ControlMes, which holds a month, year, version and starting year-month. Two periods are
''' inserted from one instance and the first is then rewritten. Both CargarControl and CargarMesAño
''' must report the period of the first listed row. The Ids are taken from the tail of ListarTodos,
''' so the inserts must be the newest rows.
''' </summary>
<Collection("BaseDatos")>
Public Class ControlMesTests

    <Fact>
    Public Sub RegistraCambiaYLeeElPeriodoEnCurso()
        Dim Control As New ControlMes With {.Mes = "04", .Año = "2024", .Version = "1", .AñoMesComienzo = "202401"}
        Control.Insertar()
        Control.Mes = "05"
        ' The same instance is inserted again with only Mes changed, which gives a second row.
        Control.Insertar()
        Dim Filas As DataTable = Control.ListarTodos()
        ' The two inserts are read as the second-to-last and last rows, which assumes ListarTodos
        ' lists rows in insertion order.
        Dim Primero As Integer = Filas.Rows(Filas.Rows.Count - 2)("Id")
        Dim Segundo As Integer = Filas.Rows(Filas.Rows.Count - 1)("Id")
        Assert.Equal("05", Filas.Rows(Filas.Rows.Count - 1)("Mes"))

        Control.Mes = "06"
        Control.Version = "2"
        Control.Modificar(Primero)
        Dim Periodo As New ControlMes
        Periodo.CargarControl()
        Dim Todos As DataTable = Control.ListarTodos()
        Assert.Equal("06", Todos.Select("Id = " & Primero)(0)("Mes"))
        Assert.Equal("2", Todos.Select("Id = " & Primero)(0)("Version"))
        ' CargarControl loads the period from whichever row ListarTodos returns first, so that row
        ' is the expected value, not necessarily the row just modified.
        Dim Enumerado As DataRow = Todos.Rows(0)
        Assert.Equal(Enumerado("Mes"), Periodo.Mes)
        Assert.Equal(Enumerado("Anomescomienzo"), Periodo.AñoMesComienzo)

        ' CargarMesAño reads the period of the database the caller names.
        Dim DeLaEmpresa As New ControlMes
        DeLaEmpresa.CargarMesAño(ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString)
        Assert.Equal(Periodo.Mes, DeLaEmpresa.Mes)
        Assert.Equal(Periodo.Año, DeLaEmpresa.Año)

        Assert.True(Control.ValidarExistencia(Primero))
        Control.Eliminar(Primero)
        Control.Eliminar(Segundo)
        Assert.False(Control.ValidarExistencia(Primero))
        Assert.False(Control.ValidarExistencia(Segundo))
    End Sub

End Class
