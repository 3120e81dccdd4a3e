''' <summary>
''' Holds one textile liquidation detail row in private fields behind plain properties, and moves
''' those values to and from the TBLDETALLESLIQUIDACION table through a fresh CapaDatos entity
''' created inside each database method, so the object itself keeps no entity between calls.
''' InsertarDetalle adds a new row from the fields, Modificar overwrites an existing row chosen by
''' its argument, and CargarDetalle and CargarDetalleLinea fill the fields from a stored row.
''' CargarDetalles returns all rows of one Numero as a DataTable. Ids queued through
''' AgregarDetalleEliminar wait in DetallesEliminados until Eliminar deletes each one from the table
''' and then empties the queue.
''' </summary>
Public Class DetallesLiquidacionTextil
    Private _Numero As String
    Private _Id As Integer
    Private _Asignacion As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _UnidadMedida As String
    Private _Lote As String
    Private _Rollo As String
    Private _Tela As String
    Private _Consumo As Decimal
    Private _CantidadLiquidar As Decimal
    Private _DesperdicioProceso As Decimal
    Private _ConsumoSubtotal As Decimal
    Private _SobranteRollo As Decimal
    Private _ToleranciaDesperdicio As Decimal
    Private _TelaFaltante As Decimal
    Private _Valor As Decimal
    Private _Subtotal As Decimal
    Private _SubtotalTela As Decimal
    Private _Anulado As Integer
    Private _Ccostos As String
    Private _Observaciones As String
    ''' <summary>
    ''' Queue of row Ids pending deletion; as a VB Collection it accepts duplicates, is filled by
    ''' AgregarDetalleEliminar and emptied at the end of Eliminar.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ''' <summary>
    ''' Hands out the live collection rather than a copy, so anything a caller adds or removes here
    ''' is exactly what Eliminar later processes.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only records the Id; the database is not touched until Eliminar runs, and queuing the same
    ''' Id twice makes Eliminar visit that row twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    ''' <summary>
    ''' InsertarDetalle never writes this value, so a new row's key comes from the table, and this
    ''' property is not refreshed after the insert.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Asignacion() As String
        Get
            Return _Asignacion
        End Get
        Set(ByVal value As String)
            _Asignacion = value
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

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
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

    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal value As String)
            _Lote = value
        End Set
    End Property

    Public Property Rollo() As String
        Get
            Return _Rollo
        End Get
        Set(ByVal value As String)
            _Rollo = value
        End Set
    End Property

    Public Property Tela() As String
        Get
            Return _Tela
        End Get
        Set(ByVal value As String)
            _Tela = value
        End Set
    End Property

    Public Property Consumo() As Decimal
        Get
            Return _Consumo
        End Get
        Set(ByVal value As Decimal)
            _Consumo = value
        End Set
    End Property

    Public Property CantidadLiquidar() As Decimal
        Get
            Return _CantidadLiquidar
        End Get
        Set(ByVal value As Decimal)
            _CantidadLiquidar = value
        End Set
    End Property

    Public Property DesperdicioProceso() As Decimal
        Get
            Return _DesperdicioProceso
        End Get
        Set(ByVal value As Decimal)
            _DesperdicioProceso = value
        End Set
    End Property

    Public Property SobranteRollo() As Decimal
        Get
            Return _SobranteRollo
        End Get
        Set(ByVal value As Decimal)
            _SobranteRollo = value
        End Set
    End Property

    Public Property ToleranciaDesperdicio() As Decimal
        Get
            Return _ToleranciaDesperdicio
        End Get
        Set(ByVal value As Decimal)
            _ToleranciaDesperdicio = value
        End Set
    End Property

    Public Property TelaFaltante() As Decimal
        Get
            Return _TelaFaltante
        End Get
        Set(ByVal value As Decimal)
            _TelaFaltante = value
        End Set
    End Property

    Public Property ConsumoSubtotal() As Decimal
        Get
            Return _ConsumoSubtotal
        End Get
        Set(ByVal value As Decimal)
            _ConsumoSubtotal = value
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

    Public Property Subtotal() As Decimal
        Get
            Return _Subtotal
        End Get
        Set(ByVal value As Decimal)
            _Subtotal = value
        End Set
    End Property

    Public Property SubtotalTela() As Decimal
        Get
            Return _SubtotalTela
        End Get
        Set(ByVal value As Decimal)
            _SubtotalTela = value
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

    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property

    ''' <summary>
    ''' Writes every field except Id as one new row; fields never assigned go in with their .NET
    ''' defaults, Nothing for strings and 0 for Decimal and Integer.
    ''' </summary>
    Public Sub InsertarDetalle()

        Dim entidad As New CapaDatos.TBLDETALLESLIQUIDACION

        With entidad
            ' AddNew must come before the column assignments so they fill a fresh row that Save
            ' then writes as an insert.
            .AddNew()
            .Numero = _Numero
            .Asignacion = _Asignacion
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .UNIDADMEDIDA = _UnidadMedida
            .Lote = _Lote
            .Rollo = _Rollo
            .Tela = _Tela
            .Consumo = _Consumo
            .Cantidadliquidar = _CantidadLiquidar
            .Desperdicioproceso = _DesperdicioProceso
            .Sobranterollo = _SobranteRollo
            .Toleranciadesperdicio = _ToleranciaDesperdicio
            .Telafaltante = _TelaFaltante
            .Consumosubtotal = _ConsumoSubtotal
            .Valor = _Valor
            .Subtotal = _Subtotal
            .Subtotaltela = _SubtotalTela
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .Observaciones = _Observaciones
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Filters with an equality test on Numero and sorts ascending by id, so lines come back in id
    ''' order; the caller receives the DataTable built by DefaultView.ToTable, not the entity's own
    ''' table.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable

        Dim entidad As New CapaDatos.TBLDETALLESLIQUIDACION

        With entidad
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Fills all fields, Id included, from the row whose primary key is Id; the pending-deletion
    ''' queue is left as it was.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)

        Dim entidad As New CapaDatos.TBLDETALLESLIQUIDACION

        With entidad
            .LoadByPrimaryKey(Id)
            ' Goes through the Id property setter, which only stores into _Id, so it matches the
            ' direct field writes below.
            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _Lote = .Lote
            _Rollo = .Rollo
            _Tela = .Tela
            _Consumo = .Consumo
            _CantidadLiquidar = .Cantidadliquidar
            _DesperdicioProceso = .Desperdicioproceso
            _SobranteRollo = .Sobranterollo
            _ToleranciaDesperdicio = .Toleranciadesperdicio
            _TelaFaltante = .Telafaltante
            _ConsumoSubtotal = .Consumosubtotal
            _Valor = .Valor
            _Subtotal = .Subtotal
            _SubtotalTela = .Subtotaltela
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Observaciones = .Observaciones
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' The row is chosen by this argument, not by _Id, and every column is then overwritten from
    ''' the fields. Example: after CargarDetalle(5) and some edits, Modificar(5) writes the edits
    ''' back to row 5, while Modificar(7) would copy the whole of row 5's edited values onto row 7.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)

        Dim entidad As New CapaDatos.TBLDETALLESLIQUIDACION

        With entidad
            ' Loading first makes Save below update the existing row instead of inserting one.
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Asignacion = _Asignacion
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .UNIDADMEDIDA = _UnidadMedida
            .Lote = _Lote
            .Rollo = _Rollo
            .Tela = _Tela
            .Consumo = _Consumo
            .Cantidadliquidar = _CantidadLiquidar
            .Desperdicioproceso = _DesperdicioProceso
            .Sobranterollo = _SobranteRollo
            .Toleranciadesperdicio = _ToleranciaDesperdicio
            .Telafaltante = _TelaFaltante
            .Consumosubtotal = _ConsumoSubtotal
            .Valor = _Valor
            .Subtotal = _Subtotal
            .Subtotaltela = _SubtotalTela
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .Observaciones = _Observaciones
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Finds a line by Numero and Referencia together, both compared with equality, and copies the
    ''' matching row into every field, Id included; unlike CargarDetalle it does not call Save.
    ''' </summary>
    Public Sub CargarDetalleLinea(ByVal Numero As String, ByVal Referencia As String)

        Dim entidad As New CapaDatos.TBLDETALLESLIQUIDACION

        With entidad
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            ' When several rows share the same Numero and Referencia, this ascending id order
            ' decides which matching row comes first.
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _Lote = .Lote
            _Rollo = .Rollo
            _Tela = .Tela
            _CantidadLiquidar = .Cantidadliquidar
            _DesperdicioProceso = .Desperdicioproceso
            _SobranteRollo = .Sobranterollo
            _ToleranciaDesperdicio = .Toleranciadesperdicio
            _TelaFaltante = .Telafaltante
            _Consumo = .Consumo
            _ConsumoSubtotal = .Consumosubtotal
            _Valor = .Valor
            _Subtotal = .Subtotal
            _SubtotalTela = .Subtotaltela
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Observaciones = .Observaciones
        End With

    End Sub

    ''' <summary>
    ''' Deletes each queued Id with its own entity: load by key, mark as deleted, save, so every row
    ''' is a separate load and save.
    ''' </summary>
    Public Sub Eliminar()

        ' The loop variable is a String while AgregarDetalleEliminar queues Integers, so each Id
        ' is converted to text before being passed as the key.
        Dim Id As String
        For Each Id In _DetallesEliminados

            Dim entidad As New CapaDatos.TBLDETALLESLIQUIDACION

            With entidad
                .LoadByPrimaryKey(Id)
                .MarkAsDeleted()
                .Save()
            End With

        Next

        ' Clearing happens only after the whole loop has run; if any Save throws, this line is
        ' skipped and every Id stays queued, including those already deleted.
        _DetallesEliminados.Clear()

    End Sub

End Class
