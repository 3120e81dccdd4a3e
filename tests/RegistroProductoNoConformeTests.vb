''' <summary>
''' Tests the nonconforming-product records and their lines. A record's Insertar returns its
''' Consecutivo. Lines carry that number to point at their record, and the record methods take it as
''' their key, while lines themselves are found by Id. The test inserts two records from one object,
''' moves a line between them, deletes lines singly and through the queue, and finally deletes both
''' records.
''' </summary>
<Collection("BaseDatos")>
Public Class RegistroProductoNoConformeTests

    ''' <summary>
    ''' Insertar returns no Id, so the helper reads it from the last line listed for the record,
    ''' relying on the newest line coming last.
    ''' </summary>
    Private Shared Function Linea(ByVal Registro As Integer, ByVal Descripcion As String, ByVal Cantidad As Decimal) As Integer
        Dim Detalle As New DetallesRegistroProductoNoConformeBO With {.Consecutivo = Registro, .Fecha = New Date(2024, 6, 3), .Persona = "Operario",
            .Proceso = "Inyeccion", .Descripcion = Descripcion, .Cantidad = Cantidad, .Disposicion = "Reproceso"}
        Detalle.Insertar()
        Return CInt(Detalle.CargarDetalles(Registro).Rows.Cast(Of DataRow)().Last()("Id"))
    End Function

    <Fact>
    Public Sub RegistraModificaYEliminaRegistrosConSusLineas()
        Dim Registro As New RegistroProductoNoConformeBO With {.Fecha = New Date(2024, 6, 3), .Reviso = "RPN1"}
        Dim Primero As Integer = Registro.Insertar()
        ' Inserting the same object again with a new reviewer creates a second record with its own
        ' Consecutivo.
        Registro.Reviso = "RPN2"
        Dim Segundo As Integer = Registro.Insertar()
        Dim Rebaba As Integer = Linea(Primero, "Rebaba", 12.5D)
        Dim Rayas As Integer = Linea(Primero, "Rayas", 3D)

        Dim Cargado As New RegistroProductoNoConformeBO
        Cargado.Cargar(Primero)
        Assert.Equal("RPN1", Cargado.Reviso)
        Cargado.Aprobo = "Calidad"
        Cargado.Modificar(Primero)
        Registro.Cargar(Primero)
        Assert.Equal("Calidad", Registro.Aprobo)
        Assert.Equal(1, Registro.ListarPorCodigo(Segundo).Rows.Count)
        ' The table can hold other records, so only rows whose reviewer starts with RPN are
        ' counted.
        Assert.Equal(2, Registro.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(Fila) CStr(Fila("Reviso")).StartsWith("RPN")))

        ' Modificar keeps the line's Id but moves it to the record its Consecutivo names.
        Dim Detalle As New DetallesRegistroProductoNoConformeBO
        Detalle.Cargar(Rayas)
        Assert.Equal(3D, Detalle.Cantidad)
        Detalle.Consecutivo = Segundo
        Detalle.Cantidad = 4.25D
        Detalle.Modificar(Rayas)
        Assert.Equal({Rebaba}, Detalle.CargarDetalles(Primero).Rows.Cast(Of DataRow)().Select(Function(Fila) CInt(Fila("Id"))))
        Assert.Equal(4.25D, CDec(Detalle.CargarDetalles(Segundo).Rows(0)("Cantidad")))
        ' With no argument, ListarPorCodigo uses the Id set on the object.
        Assert.Equal("Rebaba", New DetallesRegistroProductoNoConformeBO With {.Id = Rebaba}.ListarPorCodigo().Rows(0)("Descripcion"))

        ' The queued lines go together; a single one by its Id.
        Detalle.AgregarDetalleEliminar(Rebaba)
        Detalle.Eliminar()
        Detalle.Eliminar(Rayas)
        ' After both deletions, no line belongs to either record.
        Assert.Equal(0, Detalle.ListarTodos().Rows.Cast(Of DataRow)().Count(Function(Fila) {Primero, Segundo}.Contains(CInt(Fila("Consecutivo")))))
        Assert.False(Detalle.ValidarExistencia(Rayas))
        Registro.Eliminar(Primero)
        Registro.Eliminar(Segundo)
        Assert.False(Registro.ValidarExistencia(Primero))
    End Sub

End Class
