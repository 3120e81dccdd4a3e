' Holds one special-entry header in private fields and moves it to and from the
' TBLENTRADASESPECIALES table through the dOOdads entity of the same name. CargarEncabezado fills
' the fields from a stored row, the properties let callers read or change them, and
' InsertarEncabezado or ModificarEncabezado write them back, so a load, edit and save sequence
' needs CargarEncabezado first. Eliminar deletes no rows: for each detail line it records a
' stock-history movement that takes the quantity out, lowers the stored special-entries total, and
' then marks the header as annulled. The listing and lookup functions return DataTables.
Imports CapaDatos
Imports System.data
Imports MyGeneration.dOOdads

Public Class EntradasEspeciales

#Region "Atributos"

    Dim _Numero As String
    Dim _Mes As String
    Dim _Anulado As Boolean
    Dim _Fecha As Date
    Dim _Espera As Integer
    Dim _Observaciones As String
    Dim _Bodega As String
    Dim _CuentaCredito As String
    Dim _CuentaDebito As String
    Dim _Valor As Decimal
    Dim _FechaCreacion As Date
    Dim _ClaveUsuario As String
    ''' <summary>
    ''' Stored in the TRASLADO_PYG column on insert, update and load.
    ''' </summary>
    Dim _TrasladoGM As Integer
    Dim _CodigoProd As String
    Dim _PlanProd As Decimal
    Dim _NumeroDocumentoEspera As String
    Dim _Zona As String
    Dim _Documento As String

#End Region

#Region "Propiedades"

    '------------------------------------------Propiedades Encabezado----------------------------------------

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

    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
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

    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Public Property CuentaCredito() As String
        Get
            Return _CuentaCredito
        End Get
        Set(ByVal Value As String)
            _CuentaCredito = Value
        End Set
    End Property

    Public Property CuentaDebito() As String
        Get
            Return _CuentaDebito
        End Get
        Set(ByVal Value As String)
            _CuentaDebito = Value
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

    Public Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal Value As String)
            _CodigoProd = Value
        End Set
    End Property

    Public Property PlanProd() As Decimal
        Get
            Return _PlanProd
        End Get
        Set(ByVal Value As Decimal)
            _PlanProd = Value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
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

    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property


#End Region

#Region "Metodos"

    '-------------------------------------Metodos con el Encabezado -------------------------------

    Sub InsertarEncabezado()

        ' A new entity is made on each call, so nothing carries over between saves; AddNew adds an
        ' empty row that Save inserts with the values set below.
        Dim Doc As New TBLENTRADASESPECIALES

        With Doc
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
            .CODIGOPROD = _CodigoProd
            .PLANPROD = _PlanProd
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .DOCUMENTO = Me.Documento

            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Numero selects the stored row to update, and the number itself is not rewritten.
    ''' </summary>
    Sub ModificarEncabezado(ByVal Numero As String)

        Dim Doc As New TBLENTRADASESPECIALES

        With Doc
            .LoadByPrimaryKey(Numero)

            ' The month keeps the value read from the table instead of taking _Mes, so editing a
            ' header does not move it to another month.
            .MES = .MES
            .ANULADO = _Anulado
            .FECHA = _Fecha

            .VALOR = _Valor
            .BODEGA = _Bodega
            .CUENTACREDITO = _CuentaCredito
            .CUENTADEBITO = _CuentaDebito
            .ESPERA = _Espera
            .OBSERVACIONES = _Observaciones
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .CODIGOPROD = _CodigoProd
            .PLANPROD = _PlanProd
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .DOCUMENTO = _Documento

            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Reverses the stock effect of a special entry and annuls it; Usuario is written on each
    ''' history entry.
    ''' </summary>
    Sub Eliminar(ByVal Numero As String, ByVal Usuario As String)

        Dim t As New Transacciones
        Dim Encabezado As New TBLENTRADASESPECIALES
        Dim Detalle As New TBLDETALLESENTRADASESPECIALES
        Dim Existencia As New TBLMOVIMIENTOS
        Dim CuentasxC As New CuentasxCobrar

        Encabezado.LoadByPrimaryKey(Numero)

        ' An entry that is already annulled is left alone, so a second call does not subtract the
        ' quantities again.
        If Encabezado.ANULADO Then Exit Sub

        With Detalle
            .Where.NUMERO.Value = Numero
            ' Detail lines are walked in id order, so history entries are written in the order the
            ' lines were stored.
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        ' One Movimientos object is shared by every iteration, while Ex and MovEx are created anew
        ' for each line.
        Dim TotalSumado As New Movimientos

        ' The Do loop runs its body before MoveNext, so without this check an entry with no detail
        ' lines would still try to process a first row.
        If Detalle.RowCount > 0 Then
        Do
            Dim Ex As New Movimientos
            Dim MovEx As New HistorialMovimientos

            'Tabla Historial Movimiento'

            With MovEx
                .Usuario = Usuario
                .Numero = Encabezado.NUMERO
                .Fecha = Date.Now
                ' The module and process codes are fixed for this operation and tag the movement
                ' in the history table.
                .Modulo = 8
                .Proceso = 4
                .Referencia = Detalle.REFERENCIA
                .Bodega = Encabezado.BODEGA

                ' When no stock record exists for the warehouse, month, cost center and reference,
                ' the history starts from a zero balance.
                If Ex.ValidarExistencia(Encabezado.BODEGA, Encabezado.MES, Detalle.CCOSTOS, Detalle.REFERENCIA) Then
                    .SaldoInicial = Existencia.CargarKardexSaldosPorBodegaB(Encabezado.MES, Detalle.REFERENCIA, Encabezado.BODEGA)
                Else
                    .SaldoInicial = 0
                End If

                .Suma = 0
                .Resta = Detalle.CANTIDAD

                ' Example: a starting balance of 50 and a line quantity of 12 give a final balance
                ' of 38; a quantity larger than the balance gives a negative result.
                .SaldoFinal = .SaldoInicial - Detalle.CANTIDAD

                .Insertar()

            End With

            'Eliminación entradas especiales - Mov - Existencia

            'Modificar Entradas Especiales
            If TotalSumado.ValidarExistencia(Encabezado.BODEGA, Encabezado.MES, Detalle.CCOSTOS, Detalle.REFERENCIA) Then

                ' Only after the check succeeds is the special-entries total on the stock record
                ' lowered by the line quantity and written back under the same four keys.
                TotalSumado.EntradasEspeciales = TotalSumado.EntradasEspeciales - Detalle.CANTIDAD

                TotalSumado.Modificar(Encabezado.BODEGA, Encabezado.MES, Detalle.CCOSTOS, Detalle.REFERENCIA)

            End If


        Loop While Detalle.MoveNext
        End If

        With Encabezado
            ' The header is reloaded before flagging, and it stays in the table with its detail
            ' lines; only the annulled flag changes.
            .LoadByPrimaryKey(Numero)
            'lo anula
            .ANULADO = 1
            .Save()

        End With


    End Sub

    ''' <summary>
    ''' True when a header with that number exists.
    ''' </summary>
    Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim Doc As New TBLENTRADASESPECIALES
        Doc.LoadByPrimaryKey(Numero)

        If Doc.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Function ListarTodos() As DataTable
        Dim Doc As New TBLENTRADASESPECIALES

        With Doc
            ' Sorted by the NUMERO column in descending order.
            .Query.AddOrderBy("NUMERO", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With

    End Function

    Function ListarPorNumero(ByVal Numero As String) As DataTable

        Dim Doc As New TBLENTRADASESPECIALES

        With Doc
            ' Wrapped in wildcards so any number containing the text matches, e.g. "12" finds both
            ' "0123" and "1200".
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            .Where.NUMERO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NUMERO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With

    End Function

    ''' <summary>
    ''' Copies every column of the stored header into the fields, which the properties expose and
    ''' ModificarEncabezado writes back.
    ''' </summary>
    Sub CargarEncabezado(ByVal Numero As String)

        Dim Doc As New TBLENTRADASESPECIALES
        With Doc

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
            _CodigoProd = .CODIGOPROD
            _PlanProd = .PLANPROD
            _Observaciones = .OBSERVACIONES
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _Documento = .DOCUMENTO

        End With

    End Sub

    ''' <summary>
    ''' Delegates to the data layer; UltimaInsertada2 does the same with a connection string chosen
    ''' by the caller.
    ''' </summary>
    Function UltimaInsertada() As Integer

        Dim Doc As New TBLENTRADASESPECIALES

        Return Doc.UltimoEntradaEspecialInsertada()

    End Function

    Function UltimaInsertada2(ByVal Conexion As String) As Integer

        Dim Doc As New TBLENTRADASESPECIALES

        Return Doc.UltimoEntradaEspecialInsertada2(Conexion)

    End Function

    ''' <summary>
    ''' The SQL text is passed through unchanged and the resulting table takes the given name.
    ''' </summary>
    Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable

        Dim Doc As New TBLENTRADASESPECIALES

        Return Doc.CargarDataTableGenerico(Sql, NombreTabla)

    End Function

    ''' <summary>
    ''' Asks the data layer for a table describing the columns of the named table.
    ''' </summary>
    Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable

        Dim Doc As New TBLENTRADASESPECIALES

        Return Doc.NombreColumnasGenerico(NombreTabla)

    End Function

#End Region

End Class
