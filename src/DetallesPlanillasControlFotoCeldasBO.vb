''' <summary>
''' Holds one row's fields in memory and moves them to and from the store through
''' CapaDatos.DetallesPlanillasControlFotoCeldasDAL. Each method builds its own DAL object, so no
''' loaded row survives between calls; the only state kept across calls is the property fields and
''' the queue of ids in DetallesEliminados. A caller fills the properties and calls Insertar or
''' Modificar, or calls Cargar to fill them from a stored row. Ids queued with
''' AgregarDetalleEliminar stay in the store until the parameterless Eliminar deletes them one by
''' one and then empties the queue. CargarDetalles reads every row that shares one Consecutivo
''' value.
''' </summary>
Public Class DetallesPlanillasControlFotoCeldasBO

#Region "PROPIEDADES"

    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Empresa As String
    Private _NumeroOrden As String
    Private _QuienRecibe As String
    Private _Estado As String
    Private _Fecha As Date
    Private _NumeroCajas As Decimal
    Private _Firma As String

    Private _IdEnsamblado As String
    ''' <summary>
    ''' Queue of ids waiting to be deleted. The class only adds to it in AgregarDetalleEliminar, and
    ''' only reads and clears it in the parameterless Eliminar.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only records the id; no row is removed until Eliminar() runs. Adding the same id twice
    ''' queues it twice.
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

    Public Property Empresa() As String
        Get
            Return _Empresa
        End Get
        Set(ByVal Value As String)
            _Empresa = Value
        End Set
    End Property

    Public Property NumeroOrden() As String
        Get
            Return _NumeroOrden
        End Get
        Set(ByVal Value As String)
            _NumeroOrden = Value
        End Set
    End Property

    Public Property QuienRecibe() As String
        Get
            Return _QuienRecibe
        End Get
        Set(ByVal Value As String)
            _QuienRecibe = Value
        End Set
    End Property

    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(ByVal Value As String)
            _Estado = Value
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

    Public Property NumeroCajas() As Decimal
        Get
            Return _NumeroCajas
        End Get
        Set(ByVal Value As Decimal)
            _NumeroCajas = Value
        End Set
    End Property

    Public Property Firma() As String
        Get
            Return _Firma
        End Get
        Set(ByVal Value As String)
            _Firma = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes every property but Id to a new row. The caller must set them all before
    ''' calling.
    ''' </summary>
    Public Sub Insertar()
        ' The DAL object is local, so each call builds and saves a new row. Calling twice with the
        ' same fields tries to store two rows. Id is copied as well, so the new row receives
        ' whatever Id this object holds, which is 0 if it was never set.
        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL

        With _DetallesPlanillasControlFotoCeldasDAL
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Empresa = _Empresa
            .NumeroOrden = _NumeroOrden
            .QuienRecibe = _QuienRecibe
            .Estado = _Estado
            .Fecha = _Fecha
            .NumeroCajas = _NumeroCajas
            .Firma = _Firma
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The Id argument, not the Id property, picks the row. Seven columns are overwritten from the
    ''' fields, while Id and Consecutivo keep their stored values, so the row stays under the same
    ''' Consecutivo.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL

        With _DetallesPlanillasControlFotoCeldasDAL
            .LoadByPrimaryKey(Id)
            .Empresa = _Empresa
            .NumeroOrden = _NumeroOrden
            .QuienRecibe = _QuienRecibe
            .Estado = _Estado
            .Fecha = _Fecha
            .NumeroCajas = _NumeroCajas
            .Firma = _Firma
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes the one row with this key straight away. Eliminar() instead works through the queued
    ''' ids.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)
        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL

        With _DetallesPlanillasControlFotoCeldasDAL
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the primary-key load returned at least one row. The loaded data is thrown away and
    ''' none of the fields change.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL

        _DetallesPlanillasControlFotoCeldasDAL.LoadByPrimaryKey(Id)

        If _DetallesPlanillasControlFotoCeldasDAL.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable

        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL
        With _DetallesPlanillasControlFotoCeldasDAL
            ' Sorts by Id ascending. DefaultView.ToTable then copies the rows into a standalone
            ' DataTable, so the caller does not hold the DAL object.
            .Query.AddOrderBy(CapaDatos.DetallesPlanillasControlFotoCeldasDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo() As DataTable

        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL
        With _DetallesPlanillasControlFotoCeldasDAL
            ' Reads the Id property rather than a parameter. With Id = 7, the value becomes the
            ' text "%7%", and the Like operator turns the filter into a pattern match on Id
            ' instead of an equality test.
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.DetallesPlanillasControlFotoCeldasDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Sub Cargar(ByVal Id As Integer)

        ' Overwrites all nine fields, Id included, from the row with this key. The queue of ids to
        ' delete is left untouched.
        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL
        With _DetallesPlanillasControlFotoCeldasDAL
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Empresa = .Empresa
            _NumeroOrden = .NumeroOrden
            _QuienRecibe = .QuienRecibe
            _Estado = .Estado
            _Fecha = .Fecha
            _NumeroCajas = .NumeroCajas
            _Firma = .Firma
        End With
    End Sub

    Public Sub Eliminar()
        ' This local String shadows the _Id field, so the loop never changes the object's own Id.
        ' Each queued Integer is converted to text when it is assigned here.
        Dim _Id As String
        Dim _Transaccion As New Transacciones


        For Each _Id In _DetallesEliminados

            ' A fresh DAL object for each id makes every delete its own load, mark and save. If
            ' one of them fails part way, the ids handled before it are already gone.
            With New CapaDatos.DetallesPlanillasControlFotoCeldasDAL
                .Where.Id.Value = _Id
                .Query.AddOrderBy(CapaDatos.DetallesPlanillasControlFotoCeldasDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next

        ' The queue is emptied only after the loop ends. If any Save throws, the queue still holds
        ' every id, including those already deleted.
        _DetallesEliminados.Clear()


    End Sub

    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable

        Dim _DetallesPlanillasControlFotoCeldasDAL As New CapaDatos.DetallesPlanillasControlFotoCeldasDAL

        With _DetallesPlanillasControlFotoCeldasDAL
            ' Exact match on Consecutivo, with rows ordered by Id, so a caller gets all rows
            ' sharing that value in a stable order.
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.DetallesPlanillasControlFotoCeldasDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

End Class
