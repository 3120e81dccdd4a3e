' Reads and writes internal-note header records and production-order detail lines through the
' CapaDatos data-layer entities. Each class keeps one record's values in private fields. The
' Cargar methods copy a stored row into those fields, and the Insertar and Modificar methods copy
' the fields into a new or reloaded row and save it. Every database operation builds its own fresh
' entity, so the only state kept between calls is the class fields and the queue of detail ids
' waiting for deletion. Detail deletion is deferred: ids are queued first and removed together by
' DetallesOrdenesConfeccion.Eliminar, which then empties the queue.
Imports CapaDatos.TBLNOTASINTERNAS

''' <summary>
''' Holds one internal-note header as plain fields, with the note number as its primary key in
''' TBLNOTASINTERNAS.
''' </summary>
Public Class NotasInternas
    Private _Numero As String
    Private _Mes As String
    ''' <summary>
    ''' Used as a 0/1 annulment flag; Eliminar sets it to 1 instead of removing the row.
    ''' </summary>
    Private _Anulado As Integer
    Private _Fecha As Date
    Private _Comprobante As String
    Private _Vencimiento As Date
    Private _Factura As String
    Private _CuentaContable As String
    Private _Valor As Decimal
    Private _Espera As Integer
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    Private _TrasladoGM As Integer
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property
    Public Property Comprobante() As String
        Get
            Return _Comprobante
        End Get
        Set(ByVal Value As String)
            _Comprobante = Value
        End Set
    End Property
    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Value As String)
            _Factura = Value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
    End Property
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property
    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As Date)
            _Vencimiento = Value
        End Set
    End Property
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
    End Property
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property
    ''' <summary>
    ''' Writes every field except TrasladoGM into a brand-new row, so Numero and Mes must be set
    ''' before the call; this is the only write path that stores them.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Olinea As New CapaDatos.TBLNOTASINTERNAS
        With Olinea
            ' AddNew starts an empty row in the entity; the assignments below fill it and Save
            ' inserts it.
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Comprobante = _Comprobante
            .Factura = _Factura
            .Vencimiento = _Vencimiento
            .Valor = _Valor
            .Cuentacontable = _CuentaContable
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The row is found by the Numero argument, not by the Numero field, and its Numero and Mes
    ''' columns are left as stored. Every other column is overwritten from the fields. Call
    ''' CargarEncabezado first, or set every property, otherwise unset fields write Nothing, Date's
    ''' default value or 0 over the stored data.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Olinea As New CapaDatos.TBLNOTASINTERNAS()
        With Olinea
            .LoadByPrimaryKey(Numero)
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Comprobante = _Comprobante
            .Factura = _Factura
            .Vencimiento = _Vencimiento
            .Valor = _Valor
            .Cuentacontable = _CuentaContable
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Soft delete: the row stays in the table with Anulado = 1. ValidarExistencia still returns
    ''' True for it, and both listing methods still include it.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        Dim Olinea As New CapaDatos.TBLNOTASINTERNAS
        With Olinea
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()

        End With

    End Sub
    ''' <summary>
    ''' True when loading by primary key yields at least one row; an unknown number gives RowCount 0
    ''' and returns False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Nota As New CapaDatos.TBLNOTASINTERNAS
        Nota.LoadByPrimaryKey(Numero)
        If Nota.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns every header, annulled ones included, with no filter. The rows are ordered by the
    ''' numero column, highest first.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Ofila As New CapaDatos.TBLNOTASINTERNAS
        With Ofila
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            ' DefaultView.ToTable builds a new DataTable, so callers get rows that are no longer
            ' tied to the entity used for the query.
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Ofila As New CapaDatos.TBLNOTASINTERNAS
        With Ofila
            ' The search text is wrapped in % for a LIKE match on any part of the number. For
            ' example, "12" matches both "0012" and "1203".
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Copies the stored columns into the fields, including Numero and Mes, so a later
    ''' ModificarEncabezado call with the same number writes back unchanged values for any property
    ''' the caller leaves alone.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Ocompra As New CapaDatos.TBLNOTASINTERNAS
        With Ocompra
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Comprobante = .Comprobante
            _CuentaContable = .Cuentacontable
            _Factura = .Factura
            _Vencimiento = .Vencimiento
            _Valor = .Valor
            _Espera = .Espera
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
        End With
    End Sub
End Class
''' <summary>
''' Holds one production-order detail line from TBLORDENESCONFECCIONDETALLES. Id is the primary key
''' used by CargarDetalle, Modificar and the deletion queue, and Numero links the line to its order.
''' </summary>
Public Class DetallesOrdenesConfeccion


    Private _Numero As String
    Private _Id As Integer
    Private _Asignacion As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _UnidadMedida As String
    Private _Lote As String
    Private _Rollo As String
    Private _Consumo As Decimal
    Private _ConsumoSubtotal As Decimal
    Private _Valor As Decimal
    Private _Subtotal As Decimal
    Private _Anulado As Integer
    Private _Ccostos As String
    Private _Ensamblado As Integer
    ''' <summary>
    ''' Queue of line ids waiting for deletion. Nothing reaches the database until Eliminar runs,
    ''' and the same id can be queued more than once because Add is called without a key.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Returns the live collection itself, so callers that add or remove items change what Eliminar
    ''' will delete.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only records the id; the row is removed later, when Eliminar is called.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property
    Public Property Asignacion() As String
        Get
            Return _Asignacion
        End Get
        Set(ByVal Value As String)
            _Asignacion = Value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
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
    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property
    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property
    Public Property Rollo() As String
        Get
            Return _Rollo
        End Get
        Set(ByVal Value As String)
            _Rollo = Value
        End Set
    End Property
    Public Property Consumo() As Decimal
        Get
            Return _Consumo
        End Get
        Set(ByVal Value As Decimal)
            _Consumo = Value
        End Set
    End Property
    Public Property ConsumoSubtotal() As Decimal
        Get
            Return _ConsumoSubtotal
        End Get
        Set(ByVal Value As Decimal)
            _ConsumoSubtotal = Value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Public Property Subtotal() As Decimal
        Get
            Return _Subtotal
        End Get
        Set(ByVal Value As Decimal)
            _Subtotal = Value
        End Set
    End Property
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property
    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal Value As Integer)
            _Ensamblado = Value
        End Set
    End Property
    ''' <summary>
    ''' Inserts a new row from the current fields. The Id field is not written here and keeps
    ''' whatever value it held before.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim Olinea As New CapaDatos.TBLORDENESCONFECCIONDETALLES
        With Olinea
            .AddNew()
            .Numero = _Numero
            .Asignacion = _Asignacion
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .UNIDADMEDIDA = _UnidadMedida
            .Lote = _Lote
            .Rollo = _Rollo
            .Consumo = _Consumo
            .Consumosubtotal = _ConsumoSubtotal
            .Valor = _Valor
            .Subtotal = _Subtotal
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .ENSAMBLADO = _Ensamblado
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Lists the lines of one order by exact number match, lowest id first. It returns a detached
    ''' table and leaves this object's fields untouched.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim Odatos As New CapaDatos.TBLORDENESCONFECCIONDETALLES
        With Odatos
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Loads one line by its id and copies all columns into the fields; Me.Id goes through the
    ''' property rather than the backing field.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim Odatos As New CapaDatos.TBLORDENESCONFECCIONDETALLES
        With Odatos
            .LoadByPrimaryKey(Id)
            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _Lote = .Lote
            _Rollo = .Rollo
            _Consumo = .Consumo
            _ConsumoSubtotal = .Consumosubtotal
            _Valor = .Valor
            _Subtotal = .Subtotal
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Ensamblado = .ENSAMBLADO
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Overwrites every column of the row with the given id, Numero included, from the current
    ''' fields. Load the line first, or set every property, so unchanged columns are not replaced
    ''' with defaults.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim Odatos As New CapaDatos.TBLORDENESCONFECCIONDETALLES
        With Odatos
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Asignacion = _Asignacion
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Cantidad = _Cantidad
            .UNIDADMEDIDA = _UnidadMedida
            .Lote = _Lote
            .Rollo = _Rollo
            .Consumo = _Consumo
            .Consumosubtotal = _ConsumoSubtotal
            .Valor = _Valor
            .Subtotal = _Subtotal
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .ENSAMBLADO = _Ensamblado
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Filters on both order number and reference. The field values are taken from the row the
    ''' entity is positioned on after loading, which is the lowest id when several lines share the
    ''' same number and reference.
    ''' </summary>
    Public Sub CargarDetalleLinea(ByVal Numero As String, ByVal Referencia As String)
        Dim Odatos As New CapaDatos.TBLORDENESCONFECCIONDETALLES
        With Odatos
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _Lote = .Lote
            _Rollo = .Rollo
            _Consumo = .Consumo
            _ConsumoSubtotal = .Consumosubtotal
            _Valor = .Valor
            _Subtotal = .Subtotal
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Ensamblado = .ENSAMBLADO
        End With
    End Sub
    ''' <summary>
    ''' Deletes each queued id with its own entity: it loads the row, marks it deleted, and Save
    ''' issues the delete.
    ''' </summary>
    Public Sub Eliminar()
        Dim dato As String
        ' dato is declared as String, so each queued Integer is converted to text here and turned
        ' back into an Integer with CInt below.
        For Each dato In _DetallesEliminados
            Dim Olinea As New CapaDatos.TBLORDENESCONFECCIONDETALLES
            With Olinea
                .LoadByPrimaryKey(CInt(dato))
                .MarkAsDeleted()
                .Save()
            End With

        Next
        ' Runs only after every Save succeeds. If one throws, the queue keeps all its ids,
        ' including those already deleted earlier in the loop.
        _DetallesEliminados.Clear()
    End Sub
End Class
