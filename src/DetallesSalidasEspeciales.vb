''' <summary>
''' Holds one detail line of a special exit and copies it to and from TBLDETALLESSALIDASESPECIALES,
''' with insert, load, update and queued delete. Eliminar works through the queued ids without a
''' transaction. For each id it reuses CargarDetalle to read the line into this object, lowers the
''' SalidasEspeciales total in Movimientos and deletes the row. On failure it drops the ids already
''' handled from the queue, so a retry starts from the id that failed.
''' </summary>
Public Class DetallesSalidasEspeciales
    Private _Id As Integer
    Private _Numero As String
    Private _Anulado As Integer
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _Ccostos As String
    Private _Valor As Decimal
    Private _TarifaIva As Decimal
    Private _Serie As String
    Private _Observacion As String
    Private _Factura As String
    Private _Ensamblado As Integer
    Private _Descuento As Decimal

    ''' <summary>
    ''' 1-based queue of ids for Eliminar, filled by AgregarDetalleEliminar.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property

    Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property

    Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property

    Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property

    Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property

    Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal value As String)
            _Factura = value
        End Set
    End Property

    Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property


    Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property

    ''' <summary>
    ''' Saves a new row and returns its generated ID. PENDIENTE is always set to 0, and Serie,
    ''' Observacion and Factura are not written.
    ''' </summary>
    Public Function InsertarDetalle() As Integer
        Dim _Detalle As New CapaDatos.TBLDETALLESSALIDASESPECIALES
        With _Detalle
            .AddNew()
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .CCOSTOS = _Ccostos
            .PENDIENTE = 0
            .Save()
            Return .ID
        End With
    End Function

    ''' <summary>
    ''' Returns the details for one NUMERO, ordered by ID ascending, as a new DataTable.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim _Detalle As New CapaDatos.TBLDETALLESSALIDASESPECIALES
        With _Detalle
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies the row with this key into the fields. Eliminar relies on this to read each queued
    ''' detail, so after Eliminar the properties hold the last line processed.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim _Detalle As New CapaDatos.TBLDETALLESSALIDASESPECIALES
        With _Detalle
            .LoadByPrimaryKey(Id)
            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Cantidad = .CANTIDAD
            _Descuento = .DESCUENTO
            _TarifaIva = .TARIFAIVA
            _Ensamblado = .ENSAMBLADO
            _Anulado = .ANULADO
            _Ccostos = .CCOSTOS
        End With
    End Sub

    ''' <summary>
    ''' Updates the row selected by the Id argument with the current field values; the Id property
    ''' is not used.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim _Detalle As New CapaDatos.TBLDETALLESSALIDASESPECIALES
        With _Detalle
            .LoadByPrimaryKey(Id)
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .CCOSTOS = _Ccostos
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' There is no transaction here, so each row's movement update and delete are saved separately,
    ''' one id at a time.
    ''' </summary>
    Public Sub Eliminar()
        Dim Id As String
        Dim Procesados As Integer = 0
        Try
            For Each Id In _DetallesEliminados
                Dim _Detalle As New CapaDatos.TBLDETALLESSALIDASESPECIALES
                With _Detalle
                    Dim _SalidaEspecial As New SalidasEspeciales
                    Dim _Movimiento As New Movimientos
                    ' Overwrites this object's fields, so the Numero, Ccostos, Referencia and
                    ' Cantidad used below come from the detail just loaded.
                    CargarDetalle(CInt(Id))
                    _SalidaEspecial.CargarEncabezado(Me.Numero)
                    ' The SalidasEspeciales total is lowered by the deleted quantity only if a
                    ' Movimientos row exists for Bodega, Mes, Ccostos and Referencia.
                    If _Movimiento.ValidarExistencia(_SalidaEspecial.Bodega, _SalidaEspecial.Mes, Me.Ccostos, Me.Referencia) Then
                        _Movimiento.SalidasEspeciales = _Movimiento.SalidasEspeciales - Me.Cantidad
                        _Movimiento.Modificar(_SalidaEspecial.Bodega, _SalidaEspecial.Mes, Me.Ccostos, Me.Referencia)
                    End If

                    ' _Detalle is loaded separately from the fields above and deleted on Save.
                    .LoadByPrimaryKey(CInt(Id))
                    .MarkAsDeleted()
                    .Save()
                End With
                ' Counts ids fully handled; the Catch uses this count to trim the queue.
                Procesados += 1
            Next
        Catch ex As Exception
            Dim erro As String = ex.ToString
            ' Removing index 1 Procesados times drops the handled ids from the front. With 7, 8
            ' and 9 queued and a failure on 8, Procesados is 1, so 7 is removed and 8 and 9
            ' remain.
            For i As Integer = 1 To Procesados
                _DetallesEliminados.Remove(1)
            Next
            Throw
        End Try
        ' Runs only when every queued id was processed; after an exception the unprocessed ids
        ' stay queued.
        _DetallesEliminados.Clear()
    End Sub


End Class
