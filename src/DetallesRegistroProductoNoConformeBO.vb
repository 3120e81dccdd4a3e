''' <summary>
''' Holds one row's fields in memory and reads or writes them through
''' CapaDatos.DetallesRegistroProductoNoConformeDAL. Every method creates its own DAL object, so
''' only the property fields and the DetallesEliminados queue carry state between calls. Insertar
''' and Modificar push the fields to the store, and Cargar pulls them back. Deletion works two ways:
''' Eliminar(Id) removes one row at once, while ids queued through AgregarDetalleEliminar wait until
''' the parameterless Eliminar removes them and clears the queue. CargarDetalles returns the rows
''' that share one Consecutivo.
''' </summary>
Public Class DetallesRegistroProductoNoConformeBO

#Region "PROPIEDADES"
    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Fecha As Date
    Private _Persona As String
    Private _Proceso As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _Disposicion As String
    Private _Observaciones As String

    Private _IdEnsamblado As String

    ''' <summary>
    ''' Ids queued for removal. It is only filled by AgregarDetalleEliminar and only read and
    ''' cleared by the parameterless Eliminar.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Nothing is deleted here; the id is just appended. A repeated id is queued again.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

#End Region

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal Value As Integer)
            _Consecutivo = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _fecha = Value
        End Set
    End Property

    Public Property Persona() As String
        Get
            Return _Persona
        End Get
        Set(ByVal Value As String)
            _Persona = Value
        End Set
    End Property

    Public Property Proceso() As String
        Get
            Return _Proceso
        End Get
        Set(ByVal Value As String)
            _Proceso = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

    Public Property Disposicion() As String
        Get
            Return _Disposicion
        End Get
        Set(ByVal Value As String)
            _Disposicion = Value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes every property but Id to a new row. The caller must set them all before
    ''' calling.
    ''' </summary>
    Public Sub Insertar()
        ' A new local DAL object is used on each call, so every call attempts a separate new row.
        ' Id is copied along with the other columns, so the stored row gets this object's Id,
        ' which is 0 when it was never assigned.
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL

        With _DetallesRegistroProductoNoConformeDAL
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Persona = _Persona
            .Proceso = _Proceso
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .Disposicion = _Disposicion
            .Observaciones = _Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The row is chosen by the argument, not by the Id property. Unlike the other detail class,
    ''' Consecutivo is rewritten here, so setting a different Consecutivo before calling moves the
    ''' row to that value.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL

        With _DetallesRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Id)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Persona = _Persona
            .Proceso = _Proceso
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .Disposicion = _Disposicion
            .Observaciones = _Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Immediate single-row delete by key. The queue in DetallesEliminados is neither read nor
    ''' changed.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL

        With _DetallesRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Reports whether the key load produced any row, by checking that RowCount is above 0. The
    ''' object's fields are not filled.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL

        _DetallesRegistroProductoNoConformeDAL.LoadByPrimaryKey(Id)

        If _DetallesRegistroProductoNoConformeDAL.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL
        With _DetallesRegistroProductoNoConformeDAL
            ' Ascending by Id. ToTable detaches the result from the DAL object that loaded it.
            .Query.AddOrderBy(CapaDatos.DetallesRegistroProductoNoConformeDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo() As DataTable
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL
        With _DetallesRegistroProductoNoConformeDAL
            ' Uses the current Id property as the search value. For Id = 25 the value is the text
            ' "%25%", compared with Like, so this is a pattern match rather than an exact lookup.
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.DetallesRegistroProductoNoConformeDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Fills every field, Id included, from the row with the given key, replacing whatever values
    ''' the object held before.
    ''' </summary>
    Public Sub Cargar(ByVal Id As Integer)
        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL
        With _DetallesRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Persona = .Persona
            _Proceso = .Proceso
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _Disposicion = .Disposicion
            _Observaciones = .Observaciones
        End With
    End Sub

    Public Sub Eliminar()
        ' The local String hides the _Id field for the rest of this method. Each queued Integer is
        ' turned into text as the loop assigns it.
        Dim _Id As String
        Dim _Transaccion As New Transacciones


        For Each _Id In _DetallesEliminados

            ' Each id gets its own DAL object and its own Save. A failure part way leaves the
            ' earlier deletions in place.
            With New CapaDatos.DetallesRegistroProductoNoConformeDAL
                .Where.Id.Value = _Id
                .Query.AddOrderBy(CapaDatos.DetallesRegistroProductoNoConformeDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next

        ' Runs only once the whole loop has completed. An exception inside the loop keeps all the
        ' ids queued, even the ones already removed.
        _DetallesEliminados.Clear()


    End Sub

    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable

        Dim _DetallesRegistroProductoNoConformeDAL As New CapaDatos.DetallesRegistroProductoNoConformeDAL

        With _DetallesRegistroProductoNoConformeDAL
            ' Equal comparison on Consecutivo, with results ordered by Id. This is the way to
            ' fetch every row tied to one Consecutivo.
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.DetallesRegistroProductoNoConformeDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

End Class
