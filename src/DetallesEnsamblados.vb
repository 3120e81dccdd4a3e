''' <summary>
''' Holds one line of an Ensamblados document (quantity, discount, sale price, color, supplier, note
''' and a position called Orden) and moves it to and from TBLDETALLESENSAMBLADOS through the
''' CapaDatos entity. A caller fills the properties and calls InsertarDetalle, or calls
''' CargarDetalle, edits the fields and calls Modificar with the same Id. CargarDetalles lists a
''' document's lines in Orden sequence. Ids queued with AgregarDetalleEliminar are deleted together
''' by Eliminar, which then empties the queue.
''' </summary>
Public Class DetallesEnsamblados

    Private _Id As Integer
    Private _Anulado As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _PrecioVenta As Decimal
    Private _Ccostos As String
    Private _Color As String
    Private _Proveedor As String
    Private _Observacion As String
    ''' <summary>
    ''' Position of the line within its document, used as the sort key by CargarDetalles. Lines with
    ''' equal Orden come back in no order that the query fixes. If it is never set it stays 0, which
    ''' sorts ahead of any positive Orden.
    ''' </summary>
    Private _Orden As Integer
    ''' <summary>
    ''' Pending row ids for Eliminar. They stay here until that call finishes.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only queues the id; no database work happens until Eliminar. Duplicate ids are queued twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub
    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property
    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property
    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property
    Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property
    Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property
    Property PrecioVenta() As Decimal
        Get
            Return _PrecioVenta
        End Get
        Set(ByVal Value As Decimal)
            _PrecioVenta = Value
        End Set
    End Property

    Property Color() As String
        Get
            Return _Color
        End Get
        Set(ByVal Value As String)
            _Color = Value
        End Set
    End Property
    Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property
    Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property
    Property Proveedor() As String
        Get
            Return _Proveedor
        End Get
        Set(ByVal Value As String)
            _Proveedor = Value
        End Set
    End Property
    Property Orden() As Integer
        Get
            Return _Orden
        End Get
        Set(ByVal value As Integer)
            _Orden = value
        End Set
    End Property

    ''' <summary>
    ''' Saves a new row with every field as currently set, Anulado and Orden included. Unlike Id,
    ''' these are not filled in by the database. _Id is not written and is not updated after the
    ''' save.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim auxDetalle As New CapaDatos.TBLDETALLESENSAMBLADOS
        With auxDetalle
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .DESCUENTO = _Descuento
            .PRECIOVENTA = _PrecioVenta
            .Color = _Color
            .Anulado = _Anulado
            .CCOSTOS = _Ccostos
            .Proveedor = _Proveedor
            .Observacion = _Observacion
            .Orden = _Orden
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Sorted by orden ascending, not by id. Lines stored with Orden 3, 1 and 2 come back as 1, 2,
    ''' 3, whatever order they were inserted in.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim auxDetalle As New CapaDatos.TBLDETALLESENSAMBLADOS
        With auxDetalle
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("orden", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return auxDetalle.DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Overwrites every field, Id included, so the object can be edited and passed back to
    ''' Modificar.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim auxDetalle As New CapaDatos.TBLDETALLESENSAMBLADOS
        With auxDetalle
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _Descuento = .DESCUENTO
            _PrecioVenta = .PRECIOVENTA
            _Color = .Color
            _Observacion = .Observacion
            _Anulado = .Anulado
            _Ccostos = .CCOSTOS
            _Proveedor = .Proveedor
            _Orden = .Orden
        End With
    End Sub

    ''' <summary>
    ''' Rewrites every column, Numero and Orden included, of the row found by the Id argument.
    ''' Reordering a document's lines therefore takes a Modificar call for each line whose Orden
    ''' changes.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim auxDetalle As New CapaDatos.TBLDETALLESENSAMBLADOS
        With auxDetalle
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .DESCUENTO = _Descuento
            .PRECIOVENTA = _PrecioVenta
            .Color = _Color
            .Observacion = _Observacion
            .Anulado = _Anulado
            .CCOSTOS = _Ccostos
            .Proveedor = _Proveedor
            .Orden = _Orden
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes each queued row in its own load, mark and save, then clears the queue once the loop
    ''' completes.
    ''' </summary>
    Public Sub Eliminar()
        ' Ids were queued as Integers. The String loop variable converts them, and CInt turns them
        ' back into keys.
        For Each item As String In _DetallesEliminados
            Dim auxDetalle As New CapaDatos.TBLDETALLESENSAMBLADOS
            With auxDetalle
                .LoadByPrimaryKey(CInt(item))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        _DetallesEliminados.Clear()
    End Sub

End Class
