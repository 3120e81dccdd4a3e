''' <summary>
''' Covers employee records against the shared database: insert through Registrar, lookup, partial
''' update, text searches and removal, plus a change of the key itself. Eliminar here removes the
''' row outright, so each test takes out what it added.
''' </summary>
<Collection("BaseDatos")>
Public Class EmpleadosTests

    Private Shared Sub Registrar(ByVal Cedula As String, ByVal Nombre As String)
        Dim Empleado As New EmpleadosBO With {.Cedula = Cedula, .Nombre = Nombre, .Cargo = "Operario", .Sexo = "F",
            .FechaIngreso = #2/1/2020#, .FechaNacimiento = #7/20/1990#}
        Empleado.Insertar()
    End Sub

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaEmpleados()
        Registrar("EM-1", "Luz Marina Ospina")
        Registrar("EM-2", "Marina Restrepo")
        Dim Empleado As New EmpleadosBO
        Assert.True(Empleado.ValidarExistencia("EM-1"))
        Assert.False(Empleado.ValidarExistencia("EM-9"))

        Empleado.CargarEmpleado("EM-1")
        Empleado.Cargo = "Supervisora"
        Empleado.Celular = "3105550000"
        Empleado.Modificar("EM-1")
        Dim Cargado As New EmpleadosBO
        Cargado.CargarEmpleado("EM-1")
        Assert.Equal("Luz Marina Ospina", Cargado.Nombre)
        Assert.Equal("Supervisora", Cargado.Cargo)
        Assert.Equal("3105550000", Cargado.Celular)
        Assert.Equal(#2/1/2020#, Cargado.FechaIngreso)

        ' Marina sits in the middle of one name and at the start of the other, so the search
        ' matches inside the name; EM-1 is expected before EM-2.
        Assert.Equal(New Object() {"EM-1", "EM-2"}, Empleado.ListarPorNombre("Marina").Rows.Cast(Of DataRow)().Select(Function(Fila) Fila("Cedula")).ToArray())
        ' M-2 is inside EM-2 rather than at its start, so the code search matches within the text.
        Assert.Equal(1, Empleado.ListarPorCodigo("M-2").Rows.Count)
        Assert.Equal(0, Empleado.ListarPorCodigo("ZZ").Rows.Count)

        Empleado.Eliminar("EM-1")
        Empleado.Eliminar("EM-2")
        Assert.False(Empleado.ValidarExistencia("EM-2"))
        Assert.Equal(0, Empleado.ListarPorNombre("Marina").Rows.Count)
    End Sub

    <Fact>
    Public Sub ModificarConOtraCedulaCambiaLaLlave()
        Registrar("EM-3", "Pedro Cardona")
        Dim Empleado As New EmpleadosBO
        Empleado.CargarEmpleado("EM-3")
        Empleado.Cedula = "EM-4"
        ' The argument is the stored cedula to find, and the new one comes from the Cedula
        ' property, so the row's key changes.
        Empleado.Modificar("EM-3")
        Assert.False(Empleado.ValidarExistencia("EM-3"))
        Dim Cargado As New EmpleadosBO
        Cargado.CargarEmpleado("EM-4")
        Assert.Equal("Pedro Cardona", Cargado.Nombre)
        Cargado.Eliminar("EM-4")
    End Sub

End Class
