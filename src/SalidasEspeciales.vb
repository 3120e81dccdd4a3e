Imports Microsoft.VisualBasic
Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Holds the header of one special-exit document in memory and moves it to and from the
''' TBLSALIDASESPECIALES table; CargarEncabezado fills the fields from a stored row,
''' InsertarEncabezado and ModificarEncabezado write them back, and Eliminar voids a document after
''' returning its detail quantities to stock.
''' </summary>
Public Class SalidasEspeciales

#Region "Propiedades"

    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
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

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Private _CuentaCredito As String
    Public Property CuentaCredito() As String
        Get
            Return _CuentaCredito
        End Get
        Set(ByVal Value As String)
            _CuentaCredito = Value
        End Set
    End Property

    Private _CuentaDebito As String
    Public Property CuentaDebito() As String
        Get
            Return _CuentaDebito
        End Get
        Set(ByVal Value As String)
            _CuentaDebito = Value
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

    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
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
    ''' <summary>
    ''' Stored in the TRASLADO_PYG column, not in a column named after the property.
    ''' </summary>
    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property

    Private _PuestoTrabajo As String
    Public Property PuestoTrabajo() As String
        Get
            Return _PuestoTrabajo
        End Get
        Set(ByVal Value As String)
            _PuestoTrabajo = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as Decimal but exposed as String, so the getter turns the number into text and the
    ''' setter converts the assigned text to a number; assigning text that is not numeric raises a
    ''' cast error at the setter.
    ''' </summary>
    Private _PlanProd As Decimal
    Public Property PlanProd() As String
        Get
            Return _PlanProd
        End Get
        Set(ByVal Value As String)
            _PlanProd = Value
        End Set
    End Property


    Private _Observaciones As String
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property

    ''' <summary>
    ''' Written to the NUM_DOC_ESPERA column.
    ''' </summary>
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

    ''' <summary>
    ''' Written to the IDORDENP column.
    ''' </summary>
    Private _CodigoProd As String
    Public Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal Value As String)
            _CodigoProd = Value
        End Set
    End Property


    Private _Cliente As String
    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal Value As String)
            _Cliente = Value
        End Set
    End Property

    Private _Vendedor As String
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Value As String)
            _Vendedor = Value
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
#End Region

#Region "Persistencias"

    ''' <summary>
    ''' Adds one new row and fills every column from the current field values before saving, so all
    ''' fields the row needs must be set first; unset fields are written as their type defaults,
    ''' such as Nothing for strings or 0 for numbers.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim Objeto As New TBLSALIDASESPECIALES
        With Objeto
            .AddNew()
            .NUMERO = _Numero
            .MES = _Mes
            .ANULADO = _Anulado
            .FECHA = _Fecha
            .VALOR = _Valor
            .BODEGA = _Bodega
            .CUENTACREDITO = _CuentaCredito
            .CUENTADEBITO = _CuentaDebito
            .OBSERVACIONES = _Observaciones
            .ESPERA = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .PUESTOTRABAJO = _PuestoTrabajo
            .PLANPRODUCCION = _PlanProd
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .IDORDENP = _CodigoProd
            .CLIENTE = _Cliente
            .VENDEDOR = _Vendedor
            .DOCUMENTO = Documento
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Edits the row found by the Numero argument rather than by the Numero property. Every column
    ''' assigned here takes the current field value, so calling CargarEncabezado for the same number
    ''' first keeps columns the caller does not change. Without it, those columns are overwritten
    ''' with Nothing or 0.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim Objeto As New TBLSALIDASESPECIALES
        With Objeto
            .LoadByPrimaryKey(Numero)
            ' Assigning MES to itself keeps the stored month, so the month cannot be changed here;
            ' NUMERO and DOCUMENTO are not assigned either and also keep their stored values.
            .MES = .MES
            .ANULADO = _Anulado
            .FECHA = _Fecha
            .VALOR = _Valor
            .BODEGA = _Bodega
            .CUENTACREDITO = _CuentaCredito
            .CUENTADEBITO = _CuentaDebito
            .OBSERVACIONES = _Observaciones
            .ESPERA = _Espera
            .PUESTOTRABAJO = _PuestoTrabajo
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .PUESTOTRABAJO = _PuestoTrabajo
            .PLANPRODUCCION = _PlanProd
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .IDORDENP = _CodigoProd
            .CLIENTE = _Cliente
            .VENDEDOR = _Vendedor

            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Voids a document without deleting it: each detail line's quantity is returned to stock in
    ''' the movement totals and logged in the history, then the header is marked ANULADO. The detail
    ''' rows themselves stay in place.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String, ByVal Usuario As String)

        Dim Transaccion As New Transacciones

        Dim Objeto As New TBLSALIDASESPECIALES
        Dim ObjDetalle As New TBLDETALLESSALIDASESPECIALES
        Dim MovSaldo As New TBLMOVIMIENTOS
        Dim CargarSaldos As New CuentasxCobrar

        ' The header supplies the warehouse, month and number used for every detail line below.
        Objeto.LoadByPrimaryKey(Numero)
        With ObjDetalle
            .Where.NUMERO.Value = Numero
            ' Detail lines are visited in ascending ID order, so history entries are written in
            ' the order the lines were created.
            .Query.AddOrderBy(ObjDetalle.MetadataName.ID, WhereParameter.Dir.ASC)
            .Query.Load("AND")
        End With

        'Afectando Saldos en MOVIMIENTOS y la tabla Kardex
        Dim EliminarSaldo As New Movimientos
        Dim Movimiento As Movimientos
        Dim ObjHistorial As HistorialMovimientos

        ' Do...Loop While runs its body before testing MoveNext, so this check keeps an empty
        ' detail list from being read.
        If ObjDetalle.RowCount > 0 Then
        Do
            Movimiento = New Movimientos
            ObjHistorial = New HistorialMovimientos

            With ObjHistorial
                .Usuario = Usuario
                .Numero = Objeto.NUMERO
                .Fecha = Date.Now
                .Modulo = 9
                .Proceso = 4
                .Referencia = ObjDetalle.REFERENCIA
                .Bodega = Objeto.BODEGA

                ' Reads a kardex starting balance only when a movement row exists for this
                ' warehouse, month, cost center and reference; otherwise the history starts from
                ' 0.
                If Movimiento.ValidarExistencia(Objeto.BODEGA, Objeto.MES, ObjDetalle.CCOSTOS, ObjDetalle.REFERENCIA) Then
                    .SaldoInicial = MovSaldo.CargarKardexSaldosPorBodegaB(Objeto.MES, ObjDetalle.REFERENCIA, Objeto.BODEGA)
                Else
                    .SaldoInicial = 0
                End If
                ' The exit is reversed as an addition: with a starting balance of 10 and a line
                ' quantity of 3, the history records Suma 3, Resta 0 and SaldoFinal 13.
                .Suma = ObjDetalle.CANTIDAD
                .Resta = 0
                .SaldoFinal = .SaldoInicial + ObjDetalle.CANTIDAD
                .Insertar()
            End With

            ' The same EliminarSaldo instance serves every line. The subtraction reads its
            ' SalidasEspeciales value right after ValidarExistencia runs on that instance, so it
            ' depends on that call leaving the matching movement's values in the object.
            If EliminarSaldo.ValidarExistencia(Objeto.BODEGA, Objeto.MES, ObjDetalle.CCOSTOS, ObjDetalle.REFERENCIA) Then
                ' Lowers the special-exit total for the month by the returned quantity, which
                ' matches the Suma recorded in the history above.
                EliminarSaldo.SalidasEspeciales = EliminarSaldo.SalidasEspeciales - ObjDetalle.CANTIDAD
                EliminarSaldo.Modificar(Objeto.BODEGA, Objeto.MES, ObjDetalle.CCOSTOS, ObjDetalle.REFERENCIA)
            End If

        Loop While ObjDetalle.MoveNext
        End If

        ' Anulando el Documento
        With Objeto
            ' The header is loaded again so that the save changes only ANULADO on a fresh copy of
            ' the row.
            .LoadByPrimaryKey(Numero)
            .ANULADO = 1
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Reports whether a header row with this number exists, based on the row count left after the
    ''' key lookup.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Objeto As New TBLSALIDASESPECIALES
        Objeto.LoadByPrimaryKey(Numero)
        If Objeto.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Passes the given connection string to the table's own last-inserted lookup and returns its
    ''' integer unchanged.
    ''' </summary>
    Public Function UltimaInsertada2(ByVal Conexion As String) As Integer
        Dim Objeto As New TBLSALIDASESPECIALES
        Return Objeto.UltimoEntradaEspecialInsertada2(Conexion)

    End Function

#End Region

#Region "Consultas"

    ''' <summary>
    ''' Returns every header, highest NUMERO first; DefaultView.ToTable copies the loaded rows into
    ''' a separate DataTable in view order.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Consulta As New TBLSALIDASESPECIALES

        With Consulta
            .Query.AddOrderBy(.MetadataName.NUMERO, WhereParameter.Dir.DESC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Consulta As New TBLSALIDASESPECIALES

        With Consulta
            ' Wrapping the text in % makes this a substring match: "12" finds 12, 112 and 1203,
            ' and an empty string matches every row.
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            .Where.NUMERO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(.MetadataName.NUMERO, WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

#End Region

#Region "Carga"

    ''' <summary>
    ''' Copies one stored header into the fields, mirroring the column mapping of
    ''' InsertarEncabezado, so the same object can be edited and then passed to ModificarEncabezado.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Consulta As New TBLSALIDASESPECIALES

        With Consulta
            .LoadByPrimaryKey(Numero)
            _Numero = .NUMERO
            _Mes = .MES
            _Anulado = .ANULADO
            _Fecha = .FECHA
            _Valor = .VALOR
            _Bodega = .BODEGA
            _Espera = .ESPERA
            _CuentaCredito = .CUENTACREDITO
            _CuentaDebito = .CUENTADEBITO
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _TrasladoGM = .TRASLADO_PYG
            _PlanProd = .PLANPRODUCCION
            _PuestoTrabajo = .PUESTOTRABAJO
            _CodigoProd = .IDORDENP
            _Observaciones = .OBSERVACIONES
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _Cliente = .CLIENTE
            _Vendedor = .VENDEDOR
            _Documento = .DOCUMENTO
        End With

    End Sub

    ''' <summary>
    ''' Hands back the table's own last-inserted special-exit number without changing it.
    ''' </summary>
    Public Function UltimaInsertada() As Integer
        Dim Objeto As New TBLSALIDASESPECIALES
        Return Objeto.UltimaSalidaEspecialInsertada
    End Function

#End Region

#Region "Carga Combo genérico"

    ''' <summary>
    ''' Runs the caller's SQL text through the table object and returns the result under the given
    ''' table name, for filling generic combo lists.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim Encabezado As New TBLSALIDASESPECIALES

        Return Encabezado.CargarDataTableGenerico(Sql, NombreTabla)
    End Function

    ''' <summary>
    ''' Returns the column names of the named table as a DataTable, obtained through the same table
    ''' object.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim Encabezado As New TBLSALIDASESPECIALES

        Return Encabezado.NombreColumnasGenerico(NombreTabla)
    End Function

#End Region

End Class
