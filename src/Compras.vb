' Holds one purchase header in private fields, exposes them as properties, and moves them to and
' from the TBLCOMPRAS table. InsertarEncabezado and ModificarEncabezado copy the fields into a
' data-layer object and save it, and CargarEncabezado copies a stored row back into the same
' fields, so callers set the properties or load a header before writing one. Eliminar annuls a
' purchase instead of deleting it. For each detail line it writes an inventory history entry that
' subtracts the quantity and lowers the matching stock record's Compras figure, and then it flags
' the header as Anulado. The lookup methods answer existence checks and return DataTables of
' headers.
Imports MyGeneration.dOOdads

Public Class Compras

    Private _Numero As String
    ''' <summary>
    ''' Espera is copied verbatim to and from the Espera column, next to NumeroDocumentoEspera,
    ''' which goes to the NUM_DOC_ESPERA column.
    ''' </summary>
    Private _Espera As Integer
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Fecha As DateTime
    Private _Vencimiento As DateTime
    Private _Factura As String
    Private _Nit As String
    Private _Bodega As String
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _Iva As Decimal
    Private _CodigoRetencion As String
    Private _ReteFuente As Decimal
    Private _AnticipoIva As Decimal
    Private _RetencionIca As Decimal
    Private _FechaCreacion As Date
    ''' <summary>
    ''' ClaveUsuario is stored with the header, and Eliminar later reads it back as the user
    ''' recorded on every history entry it writes.
    ''' </summary>
    Private _ClaveUsuario As String
    ''' <summary>
    ''' TrasladoGM is persisted in the TRASLADO_PYG column, both on write and in CargarEncabezado.
    ''' </summary>
    Private _TrasladoGM As Integer
    Private _RetencionIva As Decimal
    Private _BaseIva As Decimal
    Private _Documento As String
    Private _NumeroDocumentoEspera As String
    Private _Zona As String

    Public Sub New()

    End Sub

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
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

    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    Public Property Vencimiento() As DateTime
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As DateTime)
            _Vencimiento = Value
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

    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property

    Public Property CodigoRetencion() As String
        Get
            Return _CodigoRetencion
        End Get
        Set(ByVal Value As String)
            _CodigoRetencion = Value
        End Set
    End Property

    Public Property ReteFuente() As Decimal
        Get
            Return _ReteFuente
        End Get
        Set(ByVal Value As Decimal)
            _ReteFuente = Value
        End Set
    End Property

    Public Property AnticipoIva() As Decimal
        Get
            Return _AnticipoIva
        End Get
        Set(ByVal Value As Decimal)
            _AnticipoIva = Value
        End Set
    End Property

    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal Value As Decimal)
            _Iva = Value
        End Set
    End Property

    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property

    Public Property RetencionIca() As Decimal
        Get
            Return _RetencionIca
        End Get
        Set(ByVal Value As Decimal)
            _RetencionIca = Value
        End Set
    End Property

    Public Property RetencionIva() As Decimal
        Get
            Return _RetencionIva
        End Get
        Set(ByVal Value As Decimal)
            _RetencionIva = Value
        End Set
    End Property

    Public Property BaseIva() As Decimal
        Get
            Return _BaseIva
        End Get
        Set(ByVal Value As Decimal)
            _BaseIva = Value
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

    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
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
        Set(ByVal Value As String)
            _Zona = Value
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

    ''' <summary>
    ''' AddNew starts a new row and every field, including _Numero, is written to it. The caller
    ''' must therefore fill all properties first; otherwise unset fields go in as their defaults,
    ''' such as Nothing for strings and zero for numbers.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim tabla As New CapaDatos.TBLCOMPRAS

        With tabla
            .AddNew()
            .Numero = _Numero
            .Espera = _Espera
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Vencimiento = _Vencimiento
            .Factura = _Factura
            .Nit = _Nit
            .Bodega = _Bodega
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .Codigoretencion = _CodigoRetencion
            .Retefuente = _ReteFuente
            .Anticipoiva = _AnticipoIva
            .Retencionica = _RetencionIca
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .RETENCIONIVA = _RetencionIva
            .BASEIVA = _BaseIva
            .DOCUMENTO = _Documento
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            ' Save runs inside the With block, so the row is committed as soon as the last column
            ' is assigned.
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' The Numero argument selects the row to change, and every other column is overwritten from
    ''' the fields. _Numero is not written, so the key stays the same.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim tabla As New CapaDatos.TBLCOMPRAS

        With tabla
            .LoadByPrimaryKey(Numero)
            .Espera = _Espera
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Vencimiento = _Vencimiento
            .Factura = _Factura
            .Nit = _Nit
            .Bodega = _Bodega
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .Codigoretencion = _CodigoRetencion
            .Retefuente = _ReteFuente
            .Anticipoiva = _AnticipoIva
            .Retencionica = _RetencionIca
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .RETENCIONIVA = _RetencionIva
            .BASEIVA = _BaseIva
            .DOCUMENTO = _Documento
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Annuls the purchase: inventory effects are reversed line by line, and the header stays in
    ''' the table with Anulado set, so ValidarExistencia still finds it afterwards.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)

        Dim tablaTransacciones As New Transacciones
        Dim tablaEncabezado As New CapaDatos.TBLCOMPRAS
        Dim tablaDetalle As New CapaDatos.TBLDETALLESCOMPRAS
        Dim tablaMovimientos As New CapaDatos.TBLMOVIMIENTOS
        Dim tablaCxP As New CuentasxCobrar

        ' The header is loaded first because its Bodega, Mes, Numero and CLAVEUSUARIO feed every
        ' history entry and stock lookup in the loop.
        tablaEncabezado.LoadByPrimaryKey(Numero)

        Dim kardex As Movimientos

        ' Detail lines are selected by purchase number and ordered by id, so history entries are
        ' written in line order.
        With tablaDetalle
            .Where.Numero.Value = Numero
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        ' One kardex object serves every line, and its Compras value is adjusted after each
        ' existence check.
        kardex = New Movimientos

        ' The body runs once before MoveNext is checked, so it is entered only when the purchase
        ' has detail lines.
        If tablaDetalle.RowCount > 0 Then
        Do
            ' A fresh Movimientos is made per line just to test whether a stock record exists for
            ' this warehouse, month, cost center and reference.
            Dim existencia As New Movimientos
            Dim historial As New HistorialMovimientos

            With historial
                ' The history entry records the user stored on the purchase header, not the
                ' current user, and takes its timestamp from the moment of annulment.
                .Usuario = tablaEncabezado.CLAVEUSUARIO
                .Numero = tablaEncabezado.Numero
                .Fecha = DateTime.Now
                ' Modulo and Proceso are fixed codes, converted to text with CStr before they are
                ' stored.
                .Modulo = CStr(13)
                .Proceso = CStr(4)
                .Referencia = tablaDetalle.Referencia
                .Bodega = tablaEncabezado.Bodega

                ' The opening balance is read only when a stock record exists, and otherwise it is
                ' treated as zero. The balance lookup is keyed by month, reference and warehouse
                ' only, without the cost center.
                If existencia.ValidarExistencia(tablaEncabezado.Bodega, tablaEncabezado.Mes, tablaDetalle.Ccostos, tablaDetalle.Referencia) = True Then
                    .SaldoInicial = tablaMovimientos.CargarKardexSaldosPorBodegaB(tablaEncabezado.Mes, tablaDetalle.Referencia, tablaEncabezado.Bodega)
                Else
                    .SaldoInicial = 0
                End If

                .Suma = 0
                .Resta = tablaDetalle.Cantidad
                ' Annulling removes the bought quantity: with SaldoInicial 50 and Cantidad 8, Suma
                ' is 0, Resta is 8 and SaldoFinal is 42. With no stock record it would be 0 - 8 =
                ' -8.
                .SaldoFinal = .SaldoInicial - tablaDetalle.Cantidad

                .Insertar()
            End With

            ' The stock record is adjusted only when it exists. Its Compras total drops by the
            ' line quantity, for example from 20 to 12 for a quantity of 8, before Modificar saves
            ' it under the same four keys.
            If kardex.ValidarExistencia(tablaEncabezado.Bodega, tablaEncabezado.Mes, tablaDetalle.Ccostos, tablaDetalle.Referencia) = True Then
                kardex.Compras -= tablaDetalle.Cantidad
                kardex.Modificar(tablaEncabezado.Bodega, tablaEncabezado.Mes, tablaDetalle.Ccostos, tablaDetalle.Referencia)
            End If

        Loop While tablaDetalle.MoveNext()
        End If

        With tablaEncabezado
            ' The header is reloaded by key before Anulado is set, so the flag is applied to a
            ' freshly read row and every other column is kept.
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Existence is judged by whether LoadByPrimaryKey returns any row for the purchase number.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim tabla As New CapaDatos.TBLCOMPRAS

        tabla.LoadByPrimaryKey(Numero)

        If tabla.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Detects a supplier invoice that is already registered: a row must match both the invoice
    ''' number and the Nit. The same invoice number from a different supplier does not count.
    ''' </summary>
    Public Function ValidarExistenciarFactura(ByVal Numero As String, ByVal Nit As String) As Boolean

        Dim tabla As New CapaDatos.TBLCOMPRAS

        With tabla
            .Where.Factura.Value = Numero
            .Where.Factura.Operator = WhereParameter.Operand.Equal
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        If tabla.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    Public Function ListarTodos() As DataTable

        Dim tabla As New CapaDatos.TBLCOMPRAS

        With tabla
            ' The list is sorted by numero in descending order, so the highest numbers come first.
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
        End With

        Return tabla.DefaultView.ToTable

    End Function

    ''' <summary>
    ''' The query is left entirely to the data-layer method ListarComprasPorNumero, and its table is
    ''' returned unchanged.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable

        Dim tabla As New CapaDatos.TBLCOMPRAS
        Return tabla.ListarComprasPorNumero(Numero)

    End Function

    ''' <summary>
    ''' Unlike the catalog searches, this is an exact match on Nit with no wildcards, sorted by
    ''' purchase number ascending.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable

        Dim tabla As New CapaDatos.TBLCOMPRAS

        With tabla
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        Return tabla.DefaultView.ToTable

    End Function

    ''' <summary>
    ''' This is the inverse of InsertarEncabezado. Every column of the row with this key, including
    ''' Numero, replaces the current field values.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)

        Dim tabla As New CapaDatos.TBLCOMPRAS

        With tabla
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Espera = .Espera
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Vencimiento = .Vencimiento
            _Factura = .Factura
            _Nit = .Nit
            _Bodega = .Bodega
            _Valor = .Valor
            _Descuento = .Descuento
            _Iva = .Iva
            _CodigoRetencion = .Codigoretencion
            _ReteFuente = .Retefuente
            _AnticipoIva = .Anticipoiva
            _RetencionIca = .Retencionica
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _TrasladoGM = .TRASLADO_PYG
            _RetencionIva = .RETENCIONIVA
            _BaseIva = .BASEIVA
            _Documento = .DOCUMENTO
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
        End With

    End Sub

    ''' <summary>
    ''' The value comes straight from the data-layer method UltimoCompraInsertada.
    ''' </summary>
    Public Function UltimaInsertada() As Integer

        Dim tabla As New CapaDatos.TBLCOMPRAS

        Return tabla.UltimoCompraInsertada()

    End Function

End Class
