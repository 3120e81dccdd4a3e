' Carries the values of one row of the TBLLIQUIDACIONCONFECCIONDETALLES table in private fields
' and moves them to and from a fresh data-access entity created in each method. CargarDetalle and
' CargarDetalleLinea fill the fields, the first by key and the second by the pair Numero and
' Referencia. InsertarDetalle and Modificar write the fields back, and CargarDetalles returns
' every line of one Numero as a DataTable. Deletion is deferred: ids queued through
' AgregarDetalleEliminar stay in a collection shared by the instance until Eliminar removes them
' all and empties it. No entity survives between calls, so each method does its own load and save.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesLiquidacionConfeccionTextil
    Private _Numero As String
    Private _Id As Integer
    Private _Asignacion As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _UnidadMedida As String
    Private _CantidadEntregada As Decimal
    Private _Valor As Decimal
    Private _Subtotal As Decimal
    Private _CostoTotalProceso As Decimal
    Private _Anulado As Integer
    Private _Ccostos As String
    Private _Observaciones As String
    ''' <summary>
    ''' Pending deletions, filled by AgregarDetalleEliminar and drained by Eliminar. The property
    ''' returns this same collection, so anything a caller adds to it directly is also deleted by
    ''' Eliminar.
    ''' </summary>
    Private _DetallesEliminados As Collection = New Collection

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only queues the id, and nothing touches the table until Eliminar runs. The collection does
    ''' not filter duplicates.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Numero() As String
        Get
            Return (_Numero)
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return (_Id)
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Asignacion() As String
        Get
            Return (_Asignacion)
        End Get
        Set(ByVal Value As String)
            _Asignacion = Value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return (_Referencia)
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return (_Descripcion)
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return (_Cantidad)
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

    Public Property UnidadMedida() As String
        Get
            Return (_UnidadMedida)
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property

    Public Property CantidadEntregada() As Decimal
        Get
            Return (_CantidadEntregada)
        End Get
        Set(ByVal Value As Decimal)
            _CantidadEntregada = Value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return (_Valor)
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Public Property Subtotal() As Decimal
        Get
            Return (_Subtotal)
        End Get
        Set(ByVal Value As Decimal)
            _Subtotal = Value
        End Set
    End Property

    Public Property CostoTotalProceso() As Decimal
        Get
            Return (_CostoTotalProceso)
        End Get
        Set(ByVal Value As Decimal)
            _CostoTotalProceso = Value
        End Set
    End Property

    Public Property Anulado() As Integer
        Get
            Return (_Anulado)
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property

    Public Property Ccostos() As String
        Get
            Return (_Ccostos)
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is kept as text because it is copied to and from the table unchanged, and this
    ''' property converts on each access. For example, setting 7 stores "7" and reading it gives 7
    ''' again. Text loaded from the table that is not numeric makes the getter throw an
    ''' InvalidCastException.
    ''' </summary>
    Public Property Observaciones() As Integer
        Get
            Return CInt(_Observaciones)
        End Get
        Set(ByVal Value As Integer)
            _Observaciones = CStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' Adds one new row built from the current fields and saves it. Id is neither written to the
    ''' row nor read back afterwards, so this instance's Id keeps whatever value it had before the
    ''' insert.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim oTBLLIQUIDACIONCONFECCIONDETALLES As New TBLLIQUIDACIONCONFECCIONDETALLES
        With oTBLLIQUIDACIONCONFECCIONDETALLES
            .AddNew()
            .Numero = _Numero
            .Asignacion = _Asignacion
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .UNIDADMEDIDA = _UnidadMedida
            .Cantidadentregada = _CantidadEntregada
            .Valor = _Valor
            .Subtotal = _Subtotal
            .Costotalproceso = _CostoTotalProceso
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .Observaciones = _Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns every line whose Numero equals the argument, in ascending id order. A Numero with no
    ''' lines yields an empty table. ToTable builds a new DataTable, so edits to the result do not
    ''' reach the entity.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim oTBLLIQUIDACIONCONFECCIONDETALLES As New TBLLIQUIDACIONCONFECCIONDETALLES
        With oTBLLIQUIDACIONCONFECCIONDETALLES
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal

            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Fills every field, Id included, from the row whose primary key is the argument.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim oTBLLIQUIDACIONCONFECCIONDETALLES As New TBLLIQUIDACIONCONFECCIONDETALLES
        With oTBLLIQUIDACIONCONFECCIONDETALLES
            .LoadByPrimaryKey(Id)
            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _CantidadEntregada = .Cantidadentregada
            _Valor = .Valor
            _Subtotal = .Subtotal
            _CostoTotalProceso = .Costotalproceso
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Observaciones = .Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The argument, not the Id field, picks the row to update. All thirteen columns are
    ''' overwritten with the current fields, so the fields should be filled first, typically by
    ''' CargarDetalle.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim oTBLLIQUIDACIONCONFECCIONDETALLES As New TBLLIQUIDACIONCONFECCIONDETALLES
        With oTBLLIQUIDACIONCONFECCIONDETALLES
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Asignacion = _Asignacion
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .UNIDADMEDIDA = _UnidadMedida
            .Cantidadentregada = _CantidadEntregada
            .Valor = _Valor
            .Subtotal = _Subtotal
            .Costotalproceso = _CostoTotalProceso
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .Observaciones = _Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Finds a line by Numero and Referencia instead of by key. When several rows match, the
    ''' properties read the row the entity is positioned on after Load, which is the first in
    ''' ascending id order. The resulting Id can then be passed to Modificar.
    ''' </summary>
    Public Sub CargarDetalleLinea(ByVal Numero As String, ByVal Referencia As String)
        Dim oTBLLIQUIDACIONCONFECCIONDETALLES As New TBLLIQUIDACIONCONFECCIONDETALLES
        With oTBLLIQUIDACIONCONFECCIONDETALLES
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _CantidadEntregada = .Cantidadentregada
            _Valor = .Valor
            _Subtotal = .Subtotal
            _CostoTotalProceso = .Costotalproceso
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Observaciones = .Observaciones
        End With
    End Sub

    ''' <summary>
    ''' Each queued id gets its own entity, which loads the row, marks it deleted and saves it. The
    ''' queue is emptied afterwards so that a later call does not repeat those deletions. If a Save
    ''' throws, Clear is not reached and the queue still holds every id, including those already
    ''' deleted.
    ''' </summary>
    Public Sub Eliminar()

        ' The Integer ids are read back as strings and turned into numbers again by CInt. For
        ' example, 15 becomes "15" and then 15.
        For Each Id As String In _DetallesEliminados
            Dim oTBLLIQUIDACIONCONFECCIONDETALLES As New TBLLIQUIDACIONCONFECCIONDETALLES
            With oTBLLIQUIDACIONCONFECCIONDETALLES
                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        _DetallesEliminados.Clear()

    End Sub

End Class
