''' <summary>
''' Holds one line of a DevolucionVentas document in memory and copies it to and from the
''' TBLDETALLESDEVOLUCIONVENTAS table through the CapaDatos entity, which is built on MyGeneration
''' dOOdads. To add a line, a caller fills the properties and calls InsertarDetalle. To edit one, it
''' calls CargarDetalle, changes the fields and calls Modificar with the same Id. CargarDetalles
''' lists all lines of one document number as a DataTable. Ids queued with AgregarDetalleEliminar
''' stay in the DetallesEliminados collection until Eliminar deletes their rows and empties it.
''' </summary>
Public Class DetallesDevolucionVentas

    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _TarifaIva As Decimal
    Private _NumeroRemision As String
    Private _Ensamblado As Int32
    Private _Anulado As Integer
    Private _NumeroPedido As String
    Private _Ccostos As String
    Private _UnidadMedida As String
    ''' <summary>
    ''' Pending deletions, held as boxed Integer row ids. The queue lives as long as this object and
    ''' only Eliminar empties it, so ids queued before several inserts or edits are all still there
    ''' when Eliminar runs.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ''' <summary>
    ''' Returns the same collection instance, not a copy, so callers can read the queue or add to it
    ''' directly.
    ''' </summary>
    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only queues the id; the database is not touched until Eliminar. Queuing the same id twice
    ''' puts it in the queue twice.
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
    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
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
    Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal Value As Decimal)
            _TarifaIva = Value
        End Set
    End Property
    Property NumeroRemision() As String
        Get
            Return _NumeroRemision
        End Get
        Set(ByVal Value As String)
            _NumeroRemision = Value
        End Set
    End Property
    Property Ensamblado() As Int32
        Get
            Return _Ensamblado
        End Get
        Set(ByVal Value As Int32)
            _Ensamblado = Value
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
    Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal Value As String)
            _NumeroPedido = Value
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
    Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property
    ''' <summary>
    ''' Creates a new row from the current field values and saves it at once. _Id is not copied, so
    ''' the key is left to the database, and this object's Id is not updated after the save.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim auxDetalle As New CapaDatos.TBLDETALLESDEVOLUCIONVENTAS
        With auxDetalle
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Numeroremision = _NumeroRemision
            .Ensamblado = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns every line whose Numero equals the argument, sorted by ID ascending.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim auxDetalle As New CapaDatos.TBLDETALLESDEVOLUCIONVENTAS
        With auxDetalle
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            ' Load("AND") joins the where parameters with AND. Only Numero is set here, so the
            ' result is a single equality filter.
            .Query.Load("AND")
            ' ToTable builds a separate DataTable from the view, so the result stays usable after
            ' the entity goes out of scope.
            Return auxDetalle.DefaultView.ToTable

        End With
    End Function
    ''' <summary>
    ''' Overwrites every field, Id included, with the stored row. The object can then be edited and
    ''' passed to Modificar without losing columns the caller did not touch.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim auxDetalle As New CapaDatos.TBLDETALLESDEVOLUCIONVENTAS
        With auxDetalle
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Descuento = .Descuento
            _TarifaIva = .Tarifaiva
            _NumeroRemision = .Numeroremision
            _Ensamblado = .Ensamblado
            _Anulado = .Anulado
            _NumeroPedido = .Numeropedido
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
        End With
    End Sub

    ''' <summary>
    ''' Looks the row up by the Id argument, not by _Id, then writes every column from the fields
    ''' and saves. Fields left at their defaults (Nothing or 0) replace the stored values, so call
    ''' CargarDetalle first when only some columns should change.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim auxDetalle As New CapaDatos.TBLDETALLESDEVOLUCIONVENTAS
        With auxDetalle
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Numeroremision = _NumeroRemision
            .Ensamblado = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Each queued id gets its own load, mark and save. Rows deleted before a failure stay deleted.
    ''' The queue is cleared only after the whole loop finishes.
    ''' </summary>
    Public Sub Eliminar()
        ' The ids were added as Integers. The String loop variable converts each one, and CInt
        ' converts it back for the key lookup.
        For Each item As String In _DetallesEliminados
            Dim auxDetalle As New CapaDatos.TBLDETALLESDEVOLUCIONVENTAS
            With auxDetalle
                .LoadByPrimaryKey(CInt(item))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        _DetallesEliminados.Clear()
    End Sub

End Class
