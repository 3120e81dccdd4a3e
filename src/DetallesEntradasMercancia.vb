''' <summary>
''' Holds one detail line of a goods entry in private fields and moves it to and from a
''' CapaDatos.TblDetallesEntradasMercancia table object. CargarDetalle fills the fields from a
''' stored row, and Modificar and InsertarDetalle write them back with Save. CargarDetalles returns
''' every line of one entry as a DataTable. Row deletions are queued: AgregarDetalleEliminar
''' collects ids in _DetallesEliminados, and nothing reaches the table until Eliminar runs, deletes
''' each queued row and empties the queue.
''' </summary>
Public Class DetallesEntradasMercancia
    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _TarifaIva As Decimal
    Private _Anulado As Integer
    Private _NumeroPedido As String
    Private _NumeroEntrada As String
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Ensamblado As Integer
    Private _Serie As String
    Private _Rollo As Integer
    ''' <summary>
    ''' Pending deletions. AgregarDetalleEliminar fills it, and Eliminar drains and clears it.
    ''' Duplicates are not filtered out, so an id added twice is loaded and deleted twice.
    ''' </summary>
    Private _DetallesEliminados As Collection = New Collection

    ''' <summary>
    ''' Returns the live collection rather than a copy, so callers can inspect or change the pending
    ''' deletions directly.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only records the id. The row stays in the table until Eliminar is called.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)

        _DetallesEliminados.Add(Id)

    End Sub
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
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
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property
    Public Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property
    Public Property NumeroEntrada() As String
        Get
            Return _NumeroEntrada
        End Get
        Set(ByVal value As String)
            _NumeroEntrada = value
        End Set
    End Property
    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property
    Public Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal value As String)
            _NumeroPedido = value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property
    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal value As String)
            _UnidadMedida = value
        End Set
    End Property
    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property
    Public Property Rollo() As Integer
        Get
            Return _Rollo
        End Get
        Set(ByVal value As Integer)
            _Rollo = value
        End Set
    End Property
    ''' <summary>
    ''' AddNew starts a new row and Save commits it. Id is not assigned here and NumeroEntrada is
    ''' not written. Numero is the value CargarDetalles later filters on to group lines under one
    ''' entry.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim DetallesFacturas As New CapaDatos.TblDetallesEntradasMercancia
        With DetallesFacturas
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .SERIE = _Serie
            .ROLLO = _Rollo
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Loads every row whose Numero equals the argument exactly, sorted by ascending id.
    ''' Load("AND") joins the where parameters with AND, and only Numero is set. ToTable copies the
    ''' view into a new DataTable, so edits to the result do not touch the table object. If no rows
    ''' match, the table comes back empty.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim DetallesEntradas As New CapaDatos.TblDetallesEntradasMercancia
        With DetallesEntradas
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Copies the row found by primary key into the fields. NumeroEntrada is not read, so
    ''' _NumeroEntrada keeps whatever value it had before the call.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim DetallesEntradas As New CapaDatos.TblDetallesEntradasMercancia
        With DetallesEntradas
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .valor
            _Cantidad = .cantidad
            _Descuento = .Descuento
            _TarifaIva = .Tarifaiva
            _Ensamblado = .ENSAMBLADO
            _Anulado = .Anulado
            _NumeroPedido = .Numeropedido
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
            _Serie = .SERIE
            _Rollo = .ROLLO
        End With
    End Sub
    ''' <summary>
    ''' The parameter, not _Id, picks the row. Every listed column is overwritten from the fields,
    ''' so load the line with CargarDetalle or set all properties first. Otherwise unset strings are
    ''' written as Nothing and unset numbers as 0.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim DetallesEntradas As New CapaDatos.TblDetallesEntradasMercancia
        With DetallesEntradas
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .SERIE = _Serie
            .ROLLO = _Rollo
            .Save()
        End With
    End Sub
    Public Sub Eliminar()

        ' The collection holds Integers. The loop variable is declared As String, so each id is
        ' converted to a string and CInt turns it back into an Integer key. Each row gets its own
        ' table object and its own Save. If a Save fails partway through, the earlier deletions
        ' stay committed and the queue is not cleared.
        For Each Id As String In _DetallesEliminados
            Dim DetallesEntradas As New CapaDatos.TblDetallesEntradasMercancia

            With DetallesEntradas

                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()

            End With
        Next

        ' Runs only after every delete has saved, so a later call does not repeat deletions
        ' already done.
        _DetallesEliminados.Clear()

    End Sub
End Class
