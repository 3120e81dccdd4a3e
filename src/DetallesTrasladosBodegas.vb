' Represents one line of a warehouse transfer document and moves its values to and from the
' TBLDETALLESTRASLADOSBODEGAS table through the data layer. A caller fills the properties and then
' calls InsertarDetalle or Modificar, or reads data back with CargarDetalle for one row or
' CargarDetalles for all rows of a transfer number. Lines to be removed are queued by id with
' AgregarDetalleEliminar and are removed only when Eliminar runs. For each queued id, Eliminar
' writes two history rows, adjusts the special movement totals of the source and destination
' warehouses, and deletes the row, then empties the queue.
Option Strict Off

Imports System.Data.SqlClient
Imports System.Data

Imports CapaDatos

Public Class DetallesTrasladosBodegas

#Region "Atributos"

    Private _Numero As String
    Private _Anulado As Integer
    Private _Id As Integer
    Private _Referencia As String
    Private _Descripcion As String
    Private _Ensamblado As Integer
    Private _Cantidad As Decimal
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _Lote As String
    Private _Cliente As String
    Private _Ccostos As String
    Private _CcostosDesde As String
    ''' <summary>
    ''' Holds the ids queued by AgregarDetalleEliminar. Eliminar walks them in insertion order and
    ''' empties the collection at the end, so the same instance can queue a new batch afterwards.
    ''' </summary>
    Private _DetallesEliminados As New Collection

#End Region

#Region "propiedades"

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only records the id, and nothing in the database changes until Eliminar is called. Adding
    ''' the same id twice queues it twice.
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

    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal value As String)
            _Lote = value
        End Set
    End Property

    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal value As String)
            _Cliente = value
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

    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property

    Public Property CcostosDesde() As String
        Get
            Return _CcostosDesde
        End Get
        Set(ByVal value As String)
            _CcostosDesde = value
        End Set
    End Property

#End Region


#Region "Metodos"

    ''' <summary>
    ''' Creates a new row from the current field values and returns the id the table holds after
    ''' Save, so the caller can keep it in Id. The Id field itself is not written to the row here.
    ''' </summary>
    Public Function InsertarDetalle() As Integer
        Dim n As New TBLDETALLESTRASLADOSBODEGAS
        With n
            .AddNew()
            .Numero = Me._Numero
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Valor = Me._Valor
            .Cantidad = Me._Cantidad
            .Lote = Me._Lote
            .Cliente = Me._Cliente
            .DESCUENTO = Me._Descuento
            .Ensamblado = Me._Ensamblado
            .Anulado = Me._Anulado
            .Ccostos = Me._Ccostos
            .s_CcostosDesde = Me._CcostosDesde
            .Save()
            Return .Id
        End With
    End Function

    ''' <summary>
    ''' Returns every line of one transfer number, ordered by id ascending. A number with no lines
    ''' yields an empty table.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim n As New TBLDETALLESTRASLADOSBODEGAS
        With n
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        Return n.DefaultView.ToTable
    End Function

    ''' <summary>
    ''' Loads the row with the given primary key into the fields, overwriting whatever the instance
    ''' held. CcostosDesde is not read here and keeps its previous value.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim n As New TBLDETALLESTRASLADOSBODEGAS
        With n
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Lote = .Lote
            _Cliente = .Cliente
            _Descuento = .DESCUENTO
            _Ensamblado = .Ensamblado
            _Anulado = .Anulado
            _Ccostos = .Ccostos
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by id and overwrites its columns with the current field values, so every field
    ''' must be set first, not only the changed ones. The row's CcostosDesde column is not assigned
    ''' here.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim n As New TBLDETALLESTRASLADOSBODEGAS
        With n
            .LoadByPrimaryKey(Id)
            .Numero = Me._Numero
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Valor = Me._Valor
            .Cantidad = Me._Cantidad
            .Lote = Me._Lote
            .Cliente = Me._Cliente
            .DESCUENTO = Me._Descuento
            .Ensamblado = Me._Ensamblado
            .Anulado = Me._Anulado
            .Ccostos = Me._Ccostos
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Processes each queued id in turn: it records history for both warehouses of the parent
    ''' transfer, adjusts their movement totals by the line quantity, and deletes the line.
    ''' </summary>
    Public Sub Eliminar()
        Dim Detalle As String
        Dim transacciones As New Transacciones

        '**********************************************************
        '************* DESCONTAR INVENTARIO DEL ARTICULO **********
        Dim e As New TBLTRASLADOSBODEGAS
        Dim d As New TBLMOVIMIENTOS
        Dim k As New Movimientos
        '**********************************************************
        For Each Detalle In _DetallesEliminados

            ' These are created anew for each id, so every line writes its own two history rows; c
            ' is used only to check for and read balances.
            Dim c As New Movimientos
            Dim h As New HistorialMovimientos
            Dim h1 As New HistorialMovimientos

            Dim Den As New TBLDETALLESTRASLADOSBODEGAS
            Dim Den1 As TBLDETALLESTRASLADOSBODEGAS

            ' Fetches the queued row by id so its transfer number, quantity, reference and cost
            ' centre can be read before it is deleted.
            With Den
                .Where.Id.Value = Detalle
                .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
            End With

            ' The parent transfer header, keyed by the line's Numero, supplies the user, month and
            ' both warehouses used below.
            e.LoadByPrimaryKey(Den.Numero)
            '************************************************************
            '******************** DATOS HISTORIAL ***********************
            '************************************************************
            With h
                .Usuario = e.CLAVEUSUARIO
                .Numero = e.Numero
                .Fecha = System.DateTime.Now
                ' Module 10 and process 3 are stored as strings; the destination history row below
                ' uses the same pair.
                .Modulo = CStr(10)
                .Proceso = CStr(3)
                .Referencia = Den.Referencia
                .Bodega = e.Bodega

                '************************************************
                '************* GUARDAR SALDO INICIAL ************
                '************************************************
                If (c.ValidarExistencia(e.Bodega, e.Mes, Den.Ccostos, Den.Referencia) = True) Then
                    ' The starting balance is read only when a movement row exists for this
                    ' warehouse, month, cost centre and reference; otherwise it starts at 0.
                    .SaldoInicial = c.CargarKardexSaldosPorBodegaB(e.Mes, Den.Referencia, e.Bodega)
                Else
                    .SaldoInicial = 0
                End If
                '************************************************

                .Suma = Den.Cantidad
                .Resta = 0
                ' The source warehouse row records the quantity as an addition. For example, a
                ' starting balance of 50 and a quantity of 8 give a final balance of 58.
                .SaldoFinal = .SaldoInicial + Den.Cantidad
                .Insertar()
            End With
            '************************************************************
            '************* DESCONTAR INVENTARIO EN BODEGA ***************
            '************************************************************
            If k.ValidarExistencia(e.Bodega, e.Mes, Den.Ccostos, Den.Referencia) = True Then
                With k
                    ' Reduces the special outputs of the source warehouse by the line quantity.
                    ' This is skipped when no movement row exists for that warehouse, month, cost
                    ' centre and reference.
                    .SalidasEspeciales -= Den.Cantidad
                    .Modificar(e.Bodega, e.Mes, Den.Ccostos, Den.Referencia)
                End With
            End If
            '************************************************************
            '******************** DATOS HISTORIAL ***********************
            '************************************************************
            With h1
                .Usuario = e.CLAVEUSUARIO
                .Numero = e.Numero
                .Fecha = System.DateTime.Now
                .Modulo = CStr(10)
                .Proceso = CStr(3)
                .Referencia = Den.Referencia
                ' The second history row is for the destination warehouse and records the same
                ' quantity as a subtraction.
                .Bodega = e.Bodegahacia

                '************************************************
                '************* GUARDAR SALDO INICIAL ************
                '************************************************
                If (c.ValidarExistencia(e.Bodegahacia, e.Mes, Den.Ccostos, Den.Referencia) = True) Then
                    .SaldoInicial = c.CargarKardexSaldosPorBodegaB(e.Mes, Den.Referencia, e.Bodegahacia)
                Else
                    .SaldoInicial = 0
                End If
                '************************************************

                .Suma = 0
                .Resta = Den.Cantidad
                ' For example, a starting balance of 20 and a quantity of 8 give 12. Nothing here
                ' stops the result from going below zero.
                .SaldoFinal = .SaldoInicial - Den.Cantidad
                .Insertar()
            End With
            '************************************************************
            '************* DESCONTAR INVENTARIO EN BODEGA ***************
            '************************************************************
            If k.ValidarExistencia(e.Bodegahacia, e.Mes, Den.Ccostos, Den.Referencia) = True Then
                With k
                    ' Reduces the destination warehouse's special inputs by the same quantity,
                    ' mirroring the source-side change above, and likewise only when the movement
                    ' row exists.
                    .EntradasEspeciales -= Den.Cantidad
                    .Modificar(e.Bodegahacia, e.Mes, Den.Ccostos, Den.Referencia)
                End With
            End If
            '************************************************************
            '******************** ELIMINAR DETALLE **********************
            '************************************************************
            Den1 = New TBLDETALLESTRASLADOSBODEGAS
            ' A fresh object reloads the row by id so it can be marked deleted and saved, after
            ' both warehouses have been adjusted.
            With Den1
                .Where.Id.Value = Detalle
                .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
            '************************************************************
        Next
        ' Emptying the queue after all ids are processed keeps a second call from adjusting
        ' inventory again for the same lines.
        _DetallesEliminados.Clear()
    End Sub

#End Region

End Class
