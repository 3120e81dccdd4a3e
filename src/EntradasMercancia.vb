' Manages the header of a goods-receipt entry in CapaDatos.TblEntradasMercancia, keyed by Numero.
' The fields are filled either by the caller or by CargarEncabezado, then written through
' InsertarEncabezado or ModificarEncabezado. Eliminar does not delete the header. It walks the
' receipt's detail rows, logs a HistorialMovimientos record for each, lowers the Compras quantity
' of the matching Movimientos record, and finally sets Anulado to 1 on the header. The listing
' functions return detached DataTable copies filtered or ordered by Numero or Nit.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Object
Imports MyGeneration.dOOdads

Partial Public Class EntradasMercancia

    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property

    Private _Mes As String
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as Boolean here but stored as an integer column. Writing uses CInt, where True becomes
    ''' -1 and False becomes 0; reading uses CBool, where any nonzero value, including the 1 set by
    ''' Eliminar, becomes True.
    ''' </summary>
    Private _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Private _Fecha As Date
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property

    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    Private _Vencimiento As Date
    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As Date)
            _Vencimiento = Value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Private _Descuento As Decimal
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property

    Private _CodigoRetencion As String
    Public Property CodigoRetencion() As String
        Get
            Return _CodigoRetencion
        End Get
        Set(ByVal Value As String)
            _CodigoRetencion = Value
        End Set
    End Property

    Private _ReteFuente As Decimal
    Public Property ReteFuente() As Decimal
        Get
            Return _ReteFuente
        End Get
        Set(ByVal Value As Decimal)
            _ReteFuente = Value
        End Set
    End Property

    Private _AnticipoIva As Decimal
    Public Property AnticipoIva() As Decimal
        Get
            Return _AnticipoIva
        End Get
        Set(ByVal Value As Decimal)
            _AnticipoIva = Value
        End Set
    End Property

    Private _Iva As Decimal
    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal Value As Decimal)
            _Iva = Value
        End Set
    End Property

    Private _Bodega As String
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property

    Private _RetencionIca As Decimal
    Public Property RetencionIca() As Decimal
        Get
            Return _RetencionIca
        End Get
        Set(ByVal Value As Decimal)
            _RetencionIca = Value
        End Set
    End Property

    Private _RetencionIva As Decimal
    Public Property RetencionIva() As Decimal
        Get
            Return _RetencionIva
        End Get
        Set(ByVal Value As Decimal)
            _RetencionIva = Value
        End Set
    End Property

    Private _BaseIva As Decimal
    Public Property BaseIva() As Decimal
        Get
            Return _BaseIva
        End Get
        Set(ByVal Value As Decimal)
            _BaseIva = Value
        End Set
    End Property

    Private _FechaCreacion As Date
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
    End Property

    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property

    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property

    Private _Documento As String
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property

    Private _NumeroDocumentoEspera As String
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
    End Property

    Private _Zona As String
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property

    Private _Factura As String
    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Value As String)
            _Factura = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new header row from every field, including the caller-supplied Numero key. Header
    ''' columns with no matching field in this class are not touched.
    ''' </summary>
    Public Sub InsertarEncabezado()
        With New CapaDatos.TblEntradasMercancia

            .AddNew()
            .Numero = _Numero
            .Espera = _Espera
            .Mes = _Mes
            ' CInt(True) is -1 in Visual Basic, so a header annulled through this property is
            ' stored as -1 rather than the 1 that Eliminar writes.
            .Anulado = CInt(_Anulado)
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
    ''' The row is found by the Numero argument, and the Numero field is not written, so the key
    ''' cannot be changed here; all other columns are overwritten.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        With New CapaDatos.TblEntradasMercancia

            .LoadByPrimaryKey(Numero)
            .Espera = _Espera
            .Mes = _Mes
            .Anulado = CInt(_Anulado)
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
    ''' Reverses the stock effect of a receipt before annulling it. Only Encabezado, detalles, mov
    ''' and the Movimientos/HistorialMovimientos objects take part in the work below.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)

        Dim Transaccion As New Transacciones
        Dim Encabezado As New CapaDatos.TblEntradasMercancia
        Dim detalles As New CapaDatos.TblDetallesEntradasMercancia
        Dim mov As New CapaDatos.TBLMOVIMIENTOS
        Dim CxC As New CuentasxCobrar

        'Cargamos el encabezado
        Encabezado.LoadByPrimaryKey(Numero)

        ' MOVIMIENTO
        Dim Movimiento As Movimientos

        ' Loads every detail line whose Numero matches, ordered by id, so the lines are reversed
        ' in insertion order.
        With detalles

            .Where.Numero.Value = Numero
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

        End With

        Movimiento = New Movimientos
        ' Do…Loop While runs its body before checking MoveNext, so this guard keeps a receipt with
        ' no details from running the body on an empty set.
        If detalles.RowCount > 0 Then
        Do
            ' A fresh Movimientos per line is used only to test existence for the history balance;
            ' the shared Movimiento below is the one that gets modified.
            Dim Movimiento2 As New Movimientos
            Dim Historial As New HistorialMovimientos
            With Historial
                .Usuario = Encabezado.CLAVEUSUARIO
                .Numero = Encabezado.Numero
                .Fecha = DateTime.Now
                ' Module 25 and process 4 are stored as strings on each history record written by
                ' this reversal.
                .Modulo = CStr(25)
                .Proceso = CStr(4)
                .Referencia = detalles.Referencia
                .Bodega = Encabezado.Bodega
                ' The opening balance is read from the kardex only when a movement exists for this
                ' bodega, month, cost centre and reference; otherwise it is 0.
                If Movimiento2.ValidarExistencia(Encabezado.Bodega, Encabezado.Mes, detalles.Ccostos, detalles.Referencia) = True Then
                    .SaldoInicial = mov.CargarKardexSaldosPorBodegaB(Encabezado.Mes, detalles.Referencia, Encabezado.Bodega)
                Else
                    .SaldoInicial = CDec(0)
                End If
                .Suma = CDec(0)
                .Resta = detalles.Cantidad
                ' The line quantity is logged as an outflow. For example, a SaldoInicial of 10 and
                ' a Cantidad of 3 give Resta 3 and SaldoFinal 7. The history row is written before
                ' the movement is updated in this pass.
                .SaldoFinal = .SaldoInicial - detalles.Cantidad
                .Insertar()
            End With

            With Movimiento

                ' Compras is lowered by the line quantity and saved only when the movement record
                ' exists; a line with no matching movement changes nothing here.
                If .ValidarExistencia(Encabezado.Bodega, Encabezado.Mes, detalles.Ccostos, detalles.Referencia) = True Then
                    .Compras = .Compras - detalles.Cantidad
                    .Modificar(Encabezado.Bodega, Encabezado.Mes, detalles.Ccostos, detalles.Referencia)
                End If

            End With

        Loop While detalles.MoveNext()
        End If

        'Anulamos el encabezado
        With Encabezado

            ' The header is reloaded by key before Anulado is set, so the save works on a fresh
            ' copy of the row. The row stays in the table, marked with 1.
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()

        End With
    End Sub


    ''' <summary>
    ''' A key that matches no row gives RowCount 0 and therefore False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New CapaDatos.TblEntradasMercancia

            .LoadByPrimaryKey(Numero)

            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With
    End Function

    ''' <summary>
    ''' Newest-first listing: all headers ordered by numero descending, returned as a detached copy.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        With New CapaDatos.TblEntradasMercancia

            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable

        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        With New CapaDatos.TblEntradasMercancia

            ' Wrapping the text in % makes a contains-search. For example, "12" becomes "%12%",
            ' which matches numbers such as "0123" and "1200". An empty argument becomes "%%" and
            ' matches every header.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable

        End With
    End Function

    ''' <summary>
    ''' Exact match on Nit, ordered by numero ascending, unlike the descending order of ListarTodos.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        With New CapaDatos.TblEntradasMercancia

            .Where.Nit.Value = Nit
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable

        End With
    End Function


    ''' <summary>
    ''' Copies every stored column of the header with this key into the fields, so a following
    ''' ModificarEncabezado writes the same values back.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        With New CapaDatos.TblEntradasMercancia

            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Espera = .Espera
            _Mes = .Mes
            ' Any nonzero stored value, whether -1 from InsertarEncabezado or 1 from Eliminar,
            ' loads as True.
            _Anulado = CBool(.Anulado)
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


End Class
