' Keeps the header of a purchase return in private fields and moves it to and from the
' TBLDEVOLUCIONCOMPRAS data object built on dOOdads. Callers set the properties, then call
' InsertarEncabezado to add a row or ModificarEncabezado to overwrite an existing one by key.
' CargarEncabezado does the reverse and copies a stored row into the fields, so the same instance
' can be loaded, edited and saved again. Eliminar goes through the return's detail lines, writes a
' history entry for each one and updates the matching kardex Compras value, then flags the header
' as Anulado instead of deleting it. The listing methods return DataTables copied from the loaded
' view.
Imports MyGeneration.dOOdads

Public Class DevolucionCompras


#Region "Generador de Propiedades                "
    ''' <summary>
    ''' Key of the header. InsertarEncabezado writes it, but ModificarEncabezado takes the key as an
    ''' argument and never changes this column.
    ''' </summary>
    Private _Numero As String
    Private _Mes As String
    Private _Espera As Integer
    Private _Anulado As Boolean
    Private _Fecha As DateTime
    Private _Nit As String
    ''' <summary>
    ''' CargarEncabezado reads this field and ModificarEncabezado writes it back, but
    ''' InsertarEncabezado ignores it and always stores "01".
    ''' </summary>
    Private _Factura As String
    Private _Bodega As String
    Private _Valor As Decimal
    Private _Iva As Decimal
    Private _Descuento As Decimal
    Private _ReteFuente As Decimal
    Private _CodigoRetencion As String
    ''' <summary>
    ''' Saved on insert and read by CargarEncabezado, but ModificarEncabezado leaves the stored
    ''' Compra column as it was.
    ''' </summary>
    Private _Compra As String
    Private _RetencionIca As Decimal
    Private _AnticipoIva As Decimal
    Private _FechaCreacion As DateTime
    Private _ClaveUsuario As String
    ''' <summary>
    ''' Stored in the TRASLADO_PYG column, not a column named after this field.
    ''' </summary>
    Private _TrasladoGM As Integer
    Private _RetencionIva As Decimal
    Private _BaseIva As Decimal
    ''' <summary>
    ''' Stored in the NUM_DOC_ESPERA column.
    ''' </summary>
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
    Public Property Compra() As String
        Get
            Return _Compra
        End Get
        Set(ByVal Value As String)
            _Compra = Value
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
    Public Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As DateTime)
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
#End Region
#Region "Metodos"

    ''' <summary>
    ''' Adds one new row from the current field values and saves it at once. Numero supplies the
    ''' key, and Factura is the fixed "01" rather than _Factura.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim mCapaDatos As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        With mCapaDatos
            .AddNew()
            .Numero = _Numero
            .Espera = _Espera
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Factura = "01"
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
            .Compra = _Compra
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose key is Numero and replaces every column except Numero and Compra with
    ''' the current field values, then saves. The fields are not reloaded first, so any field the
    ''' caller left unset overwrites the stored column with its default value.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim mCapaDatos As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        With mCapaDatos
            .LoadByPrimaryKey(Numero)
            .Espera = _Espera
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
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
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Annuls a return. The integer argument goes through CStr for the header key lookup, but the
    ''' detail filter uses the integer itself. Detail lines are sorted by id, so history entries are
    ''' written in line order.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As Integer)
        Dim mtransacciones As New Transacciones
        Dim mEncabezadoDev As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        Dim mDetalleDev As New CapaDatos.TBLDETALLESDEVOLUCIONCOMPRAS
        Dim mMovimientos As New CapaDatos.TBLMOVIMIENTOS
        Dim mCuentasPagar As New CuentasxPagar
        ' The header is loaded before the loop so that each history entry can copy the user,
        ' number, warehouse and month from it.
        mEncabezadoDev.LoadByPrimaryKey(CStr(Numero))

        With mDetalleDev
            .Where.Numero.Value = Numero
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        ' This single Movimientos instance is reused for every line. Compras is read and Modificar
        ' is called only after ValidarExistencia returns True for that line's warehouse, month,
        ' cost centre and reference.
        Dim mMovimientosKardex As New Movimientos
        ' This guard is needed because Do...Loop While runs the body before it tests MoveNext.
        ' Without it, a return with no detail lines would read fields from an empty result.
        If mDetalleDev.RowCount > 0 Then
        Do
            Dim mMovimientosK As New Movimientos
            Dim mHistorialMovimientos As New HistorialMovimientos
            With mHistorialMovimientos
                .Usuario = mEncabezadoDev.CLAVEUSUARIO
                .Numero = mEncabezadoDev.Numero
                .Fecha = DateTime.Now
                .Modulo = CStr(13)
                .Proceso = CStr(4)
                .Referencia = mDetalleDev.Referencia
                .Bodega = mEncabezadoDev.Bodega
                ' The opening balance comes from the warehouse kardex only when a movement record
                ' exists for this warehouse, month, cost centre and reference; otherwise it is
                ' zero.
                If mMovimientosK.ValidarExistencia(mEncabezadoDev.Bodega, mEncabezadoDev.Mes, mDetalleDev.Ccostos, mDetalleDev.Referencia) Then
                    .SaldoInicial = mMovimientos.CargarKardexSaldosPorBodegaB(mEncabezadoDev.Mes, mDetalleDev.Referencia, mEncabezadoDev.Bodega)
                Else
                    .SaldoInicial = 0
                End If
                ' The balance goes up by the line quantity. For example, an opening balance of 10
                ' and a line of 3 give Suma 3, Resta 0 and SaldoFinal 13.
                .Suma = mDetalleDev.Cantidad
                .Resta = 0
                .SaldoFinal = .SaldoInicial + mDetalleDev.Cantidad
                .Insertar()
            End With
            ' Lines with no matching kardex record get only the history entry, and no Compras
            ' update.
            If mMovimientosKardex.ValidarExistencia(mEncabezadoDev.Bodega, mEncabezadoDev.Mes, mDetalleDev.Ccostos, mDetalleDev.Referencia) Then
                ' Adds the line quantity to the stored Compras value, so 50 plus a line of 3 is
                ' saved as 53.
                mMovimientosKardex.Compras = mMovimientosKardex.Compras + mDetalleDev.Cantidad
                mMovimientosKardex.Modificar(mEncabezadoDev.Bodega, mEncabezadoDev.Mes, mDetalleDev.Ccostos, mDetalleDev.Referencia)
            End If
        Loop While mDetalleDev.MoveNext()
        End If
        ' The header is reloaded by key and then flagged, so the row stays in the table and
        ' ValidarExistencia still finds it after annulment.
        With mEncabezadoDev
            .LoadByPrimaryKey(CStr(Numero))
            .Anulado = 1
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when a row with this key exists, whether or not it is annulled.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim mObjecto As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        mObjecto.LoadByPrimaryKey(Numero)
        If mObjecto.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads every return sorted by numero in descending order. ToTable copies the rows out of the
    ''' data object's default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim mObjectoCapaDatos As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        With mObjectoCapaDatos
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Matches the NIT exactly and sorts the results by numero in ascending order.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        Dim mObjectoCapaDatos As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        With mObjectoCapaDatos
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Builds a partial match for Like, so an input of "12" becomes "%12%" and finds numbers such
    ''' as 12, 112 and 1203. Any % or _ typed by the caller also acts as a wildcard.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim mObjectoCapaDatos As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        With mObjectoCapaDatos
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Copies every column of the row with key Numero into the fields, including Factura and
    ''' Compra. A following ModificarEncabezado with the same key then writes the loaded values back
    ''' unchanged, except for any properties the caller edits in between.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim mCapaDatos As New CapaDatos.TBLDEVOLUCIONCOMPRAS
        With mCapaDatos
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Espera = .Espera
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Compra = .Compra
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
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
        End With
    End Sub

#End Region

End Class
