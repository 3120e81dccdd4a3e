''' <summary>
''' Holds one injection production-order detail row and moves it to and from
''' CapaDatos.DetallesOrdenProduccionInyeccionDAL. Every method builds a fresh DAL object, so no DAL
''' state carries over between calls. Insertar, Modificar and Cargar copy Id, Consecutivo, Fecha,
''' Cantidad and Cedula between this object and one DAL row. The list methods return DataTable
''' copies of the loaded rows. Deletion works two ways: Eliminar(Id) deletes a row at once, or
''' AgregarDetalleEliminar queues ids in DetallesEliminados and the parameterless Eliminar later
''' deletes each queued id and empties the queue.
''' </summary>
Public Class DetallesOrdenProduccionInyeccionBO

#Region " Atributos "
    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Fecha As Date
    Private _Cantidad As Decimal
    Private _Cedula As String
    Private _IdEnsamblado As String
    ''' <summary>
    ''' Queue of detail ids, filled by AgregarDetalleEliminar and drained by the parameterless
    ''' Eliminar. It is created with the object, and DetallesEliminados exposes this same instance,
    ''' so callers can read or change the queue directly.
    ''' </summary>
    Private _DetallesEliminados As New Collection
#End Region

#Region " Propiedades "
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property

    Public Property Cedula() As String
        Get
            Return _Cedula
        End Get
        Set(ByVal value As String)
            _Cedula = value
        End Set
    End Property

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Only records the id; nothing is deleted until Eliminar() runs. Adding the same id twice
    ''' queues it twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

#Region " Metodos "
    ''' <summary>
    ''' Id is written from the field rather than left to the database, so the caller sets Id before
    ''' calling.
    ''' </summary>
    Public Sub Insertar()
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Cantidad = _Cantidad
            .Cedula = _Cedula
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The row is found by the Id argument, not by the Id field, and its Id is never changed.
    ''' Consecutivo, Fecha, Cantidad and Cedula take this object's current values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .LoadByPrimaryKey(Id)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Cantidad = _Cantidad
            .Cedula = _Cedula
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Id As Integer)
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Reports whether LoadByPrimaryKey returned any row; this object's fields are not changed.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .LoadByPrimaryKey(Id)
            If Dao.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .Query.AddOrderBy(Dao.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Filters on the object's own Id field, wrapped in % wildcards for a LIKE match. With Id = 5
    ''' the pattern is %5%, which as text matches 5, 15, 50 and 105, so the result can hold several
    ''' rows.
    ''' </summary>
    Public Function ListarPorCodigo() As DataTable
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(Dao.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Overwrites the five mapped fields from the loaded row; DetallesEliminados is left as it is.
    ''' </summary>
    Public Sub Cargar(ByVal Id As Integer)
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Cantidad = .Cantidad
            _Cedula = .Cedula

        End With
    End Sub

    ''' <summary>
    ''' Returns every detail whose Consecutivo equals the argument, ordered by Id ascending.
    ''' </summary>
    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
        With Dao
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(Dao.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Each queued id gets its own DAL object, load, MarkAsDeleted and Save, so each deletion is
    ''' saved separately.
    ''' </summary>
    Public Sub Eliminar()
        Dim Id As String
        Dim TR As New Transacciones
        For Each Id In _DetallesEliminados
            Dim Dao As New CapaDatos.DetallesOrdenProduccionInyeccionDAL
            With Dao
                .Where.Id.Value = Id
                .Query.AddOrderBy(Dao.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Emptied only after the loop finishes. If a Save throws, the queue is kept whole,
        ' including ids whose rows were already deleted.
        _DetallesEliminados.Clear()
    End Sub


#End Region


End Class
