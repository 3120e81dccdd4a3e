' Keeps one invoice header in memory, copies it to and from the TBLFACTURAS table through dOOdads,
' and builds receivable and stock records from stored invoices. Callers either fill the properties
' and call InsertarEncabezado, or load a row with CargarEncabezado, change properties and write
' them back with ModificarEncabezado; both writes send every field, so the in-memory state must be
' complete first. Eliminar reverses an invoice: it books each detail line's quantity into stock
' history and sales totals, calls CuentasxCobrar.Eliminar and marks the header annulled. The
' Organizar methods and CerrarMesCorrectamente read stored rows and insert CuentasxCobrar records;
' the month close carries each unpaid balance into the next control month and then advances
' ControlMes.
Imports System
Imports System.Data
Imports MyGeneration.dOOdads
Imports CapaDatos

''' <summary>
''' Each property is backed by one private field, and the field names, not the properties, are what
''' the methods below read and write. Apart from Numero, every field maps one-to-one to a
''' TBLFACTURAS column, so a new column needs a field, a property and a line in InsertarEncabezado,
''' ModificarEncabezado and CargarEncabezado.
''' </summary>
Public Class Facturas

#Region "Propiedades"

    ''' <summary>
    ''' Primary key of the header row. InsertarEncabezado writes it, but ModificarEncabezado takes
    ''' the key as a parameter and never writes this field, so it cannot be used to renumber an
    ''' invoice.
    ''' </summary>
    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    ''' <summary>
    ''' Month key stored with the header. Eliminar passes the stored MES to the stock lookups, and
    ''' the Organizar methods compare it against fixed month strings to choose which receivable to
    ''' build.
    ''' </summary>
    Private _Mes As String
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal value As String)
            _Mes = value
        End Set
    End Property


    ''' <summary>
    ''' Eliminar sets this column on the stored row instead of deleting it, so annulled invoices
    ''' still appear in ListarTodos and ListarPorNit results.
    ''' </summary>
    Private _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
        End Set
    End Property

    Private _Fecha As Date
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property

    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property

    Private _Vencimiento As Date
    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal value As Date)
            _Vencimiento = value
        End Set
    End Property

    Private _Vendedor As String
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal value As String)
            _Vendedor = value
        End Set
    End Property

    ''' <summary>
    ''' The list methods do not filter on this column. They filter on DOCUMENTO, matched against a
    ''' terminal's CONSECUTIVO.
    ''' </summary>
    Private _Terminal As String
    Public Property Terminal() As String
        Get
            Return _Terminal
        End Get
        Set(ByVal value As String)
            _Terminal = value
        End Set
    End Property

    ''' <summary>
    ''' The Organizar methods add this to Iva to get a receivable's amount. For example, Valor 1000
    ''' and Iva 190 give a receivable of 1190.
    ''' </summary>
    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Private _Descuento As Decimal
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property

    Private _CodigoRetencion As String
    Public Property CodigoRetencion() As String
        Get
            Return _CodigoRetencion
        End Get
        Set(ByVal value As String)
            _CodigoRetencion = value
        End Set
    End Property

    Private _ReteFuente As Decimal
    Public Property ReteFuente() As Decimal
        Get
            Return _ReteFuente
        End Get
        Set(ByVal value As Decimal)
            _ReteFuente = value
        End Set
    End Property

    Private _AnticipoIva As Decimal
    Public Property AnticipoIva() As Decimal
        Get
            Return _AnticipoIva
        End Get
        Set(ByVal value As Decimal)
            _AnticipoIva = value
        End Set
    End Property

    Private _Iva As Decimal
    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal value As Decimal)
            _Iva = value
        End Set
    End Property

    ''' <summary>
    ''' Eliminar uses the stored BODEGA for every stock lookup and history record of the invoice's
    ''' detail lines.
    ''' </summary>
    Private _Bodega As String
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal value As String)
            _Bodega = value
        End Set
    End Property

    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal value As Integer)
            _Espera = value
        End Set
    End Property

    Private _Impreso As Integer
    Public Property Impreso() As Integer
        Get
            Return _Impreso
        End Get
        Set(ByVal value As Integer)
            _Impreso = value
        End Set
    End Property

    Private _RetencionIca As Decimal
    Public Property RetencionIca() As Decimal
        Get
            Return _RetencionIca
        End Get
        Set(ByVal value As Decimal)
            _RetencionIca = value
        End Set
    End Property

    Private _FechaCreacion As Date
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As Date)
            _FechaCreacion = value
        End Set
    End Property

    ''' <summary>
    ''' Eliminar copies the stored value into each history record's Usuario.
    ''' </summary>
    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal value As String)
            _ClaveUsuario = value
        End Set
    End Property


    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal value As Integer)
            _TrasladoGM = value
        End Set
    End Property

    Private _Pedido As String
    Public Property Pedido() As String
        Get
            Return _Pedido
        End Get
        Set(ByVal value As String)
            _Pedido = value
        End Set
    End Property

    Private _OrdenCompra As String
    Public Property OrdenCompra() As String
        Get
            Return _OrdenCompra
        End Get
        Set(ByVal value As String)
            _OrdenCompra = value
        End Set
    End Property

    Private _IcoTerm As String
    Public Property IcoTerm() As String
        Get
            Return _IcoTerm
        End Get
        Set(ByVal value As String)
            _IcoTerm = value
        End Set
    End Property

    Private _PuertoEmbarque As String
    Public Property PuertoEmbarque() As String
        Get
            Return _PuertoEmbarque
        End Get
        Set(ByVal value As String)
            _PuertoEmbarque = value
        End Set
    End Property

    Private _PuertoLlegada As String
    Public Property PuertoLlegada() As String
        Get
            Return _PuertoLlegada
        End Get
        Set(ByVal value As String)
            _PuertoLlegada = value
        End Set
    End Property

    Private _Observaciones As String
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property

    Private _ObservacionD As String
    Public Property ObservacionD() As String
        Get
            Return _ObservacionD
        End Get
        Set(ByVal value As String)
            _ObservacionD = value
        End Set
    End Property

    Private _ObservacionT As String
    Public Property ObservacionT() As String
        Get
            Return _ObservacionT
        End Get
        Set(ByVal value As String)
            _ObservacionT = value
        End Set
    End Property

    Private _ObservacionC As String
    Public Property ObservacionC() As String
        Get
            Return _ObservacionC
        End Get
        Set(ByVal value As String)
            _ObservacionC = value
        End Set
    End Property

    Private _Observacion As String
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Private _PesoNeto As Decimal
    Public Property PesoNeto() As Decimal
        Get
            Return _PesoNeto
        End Get
        Set(ByVal value As Decimal)
            _PesoNeto = value
        End Set
    End Property

    Private _PesoBruto As Decimal
    Public Property PesoBruto() As Decimal
        Get
            Return _PesoBruto
        End Get
        Set(ByVal value As Decimal)
            _PesoBruto = value
        End Set
    End Property

    Private _TotalBultos As Decimal
    Public Property TotalBultos() As Decimal
        Get
            Return _TotalBultos
        End Get
        Set(ByVal value As Decimal)
            _TotalBultos = value
        End Set
    End Property

    Private _Originaria As Integer
    Public Property Originaria() As Integer
        Get
            Return _Originaria
        End Get
        Set(ByVal value As Integer)
            _Originaria = value
        End Set
    End Property

    Private _Plazo As Decimal
    Public Property Plazo() As Decimal
        Get
            Return _Plazo
        End Get
        Set(ByVal value As Decimal)
            _Plazo = value
        End Set
    End Property

    Private _TasaCambio As Decimal
    Public Property TasaCambio() As Decimal
        Get
            Return _TasaCambio
        End Get
        Set(ByVal value As Decimal)
            _TasaCambio = value
        End Set
    End Property

    Private _Remision As String
    Public Property Remision() As String
        Get
            Return _Remision
        End Get
        Set(ByVal value As String)
            _Remision = value
        End Set
    End Property

    Private _Anticipo As Decimal
    Public Property Anticipo() As Decimal
        Get
            Return _Anticipo
        End Get
        Set(ByVal value As Decimal)
            _Anticipo = value
        End Set
    End Property

    Private _CPago As Integer
    Public Property CPago() As Integer
        Get
            Return _CPago
        End Get
        Set(ByVal value As Integer)
            _CPago = value
        End Set
    End Property

    Private _DireccionEntrega As String
    Public Property DireccionEntrega() As String
        Get
            Return _DireccionEntrega
        End Get
        Set(ByVal value As String)
            _DireccionEntrega = value
        End Set
    End Property

    Private _Seriales As Integer
    Public Property Seriales() As Integer
        Get
            Return _Seriales
        End Get
        Set(ByVal value As Integer)
            _Seriales = value
        End Set
    End Property

    ''' <summary>
    ''' ListarTodos and ListarPorNit compare this column with the CONSECUTIVO of the terminal passed
    ''' to them.
    ''' </summary>
    Private _Documento As String
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal value As String)
            _Documento = value
        End Set
    End Property

    Private _NumeroDocumentoEspera As String
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal value As String)
            _NumeroDocumentoEspera = value
        End Set
    End Property

    Private _Zona As String
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property

    Private _OrdenProduccion As String
    Public Property OrdenProduccion() As String
        Get
            Return _OrdenProduccion
        End Get
        Set(ByVal value As String)
            _OrdenProduccion = value
        End Set
    End Property

    Private _Flete As Decimal
    Public Property Flete() As Decimal
        Get
            Return _Flete
        End Get
        Set(ByVal value As Decimal)
            _Flete = value
        End Set
    End Property

#End Region


#Region "Funciones"

    ''' <summary>
    ''' Adds one new TBLFACTURAS row from the current field values and saves it. A fresh table
    ''' object is created on each call, so no row or state is shared between calls. Every field is
    ''' written, including ones the caller never set, which then go in as their Visual Basic
    ''' defaults (Nothing, 0 or False).
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim objFacturas As New TBLFACTURAS

        With objFacturas

            ' AddNew must come before the assignments, or the column setters would act on no
            ' current row.
            .AddNew()
            .NUMERO = _Numero
            .MES = _Mes
            .ANULADO = _Anulado
            .FECHA = _Fecha
            .NIT = _Nit
            .VENCIMIENTO = _Vencimiento
            .VENDEDOR = _Vendedor
            .TERMINAL = _Terminal
            .VALOR = _Valor
            .DESCUENTO = _Descuento
            .CODIGORETENCION = _CodigoRetencion
            .RETEFUENTE = _ReteFuente
            .ANTICIPOIVA = _AnticipoIva
            .IVA = _Iva
            .BODEGA = _Bodega
            .ESPERA = _Espera
            .IMPRESO = _Impreso
            .RETENCIONICA = _RetencionIca
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            ' The property and column names differ here (TrasladoGM to TRASLADO_GM), as they do
            ' for NumeroDocumentoEspera and NUM_DOC_ESPERA below.
            .TRASLADO_GM = _TrasladoGM
            .PEDIDO = _Pedido
            .ORDENCOMPRA = _OrdenCompra
            .ICOTERM = _IcoTerm
            .PUERTOEMBARQUE = _PuertoEmbarque
            .PUERTOLLEGADA = _PuertoLlegada
            .OBSERVACIONES = _Observaciones
            .OBSERVACIOND = _ObservacionD
            .OBSERVACIONT = _ObservacionT
            .OBSERVACIONC = _ObservacionC
            .OBSERVACION = _Observacion
            .PESONETO = _PesoNeto
            .PESOBRUTO = _PesoBruto
            .TOTALBULTOS = _TotalBultos
            .ORIGINARIA = _Originaria
            .PLAZO = _Plazo
            .TASACAMBIO = _TasaCambio
            .REMISION = _Remision
            .ANTICIPO = _Anticipo
            .CPAGO = _CPago
            .DIRECCIONENTREGA = _DireccionEntrega
            .SERIALES = _Seriales
            .DOCUMENTO = _Documento
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .ORDENPRODUCCION = _OrdenProduccion
            .FLETE = _Flete
            ' Save persists the added row. Assignments made without it are lost when the object
            ' goes out of scope.
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Loads the row whose key equals Numero and overwrites every column except NUMERO with the
    ''' current field values, then saves it. Because all fields are written, a caller that only sets
    ''' a few properties will overwrite the rest with defaults. The usual safe order is
    ''' CargarEncabezado, then change properties, then this method.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim objFacturas As New TBLFACTURAS

        With objFacturas
            ' Only the primary-key lookup decides which row is changed; the _Numero field plays no
            ' part here.
            .LoadByPrimaryKey(Numero)
            .MES = _Mes
            .ANULADO = _Anulado
            .FECHA = _Fecha
            .NIT = _Nit
            .VENCIMIENTO = _Vencimiento
            .VENDEDOR = _Vendedor
            .TERMINAL = _Terminal
            .VALOR = _Valor
            .DESCUENTO = _Descuento
            .CODIGORETENCION = _CodigoRetencion
            .RETEFUENTE = _ReteFuente
            .ANTICIPOIVA = _AnticipoIva
            .IVA = _Iva
            .BODEGA = _Bodega
            .ESPERA = _Espera
            .IMPRESO = _Impreso
            .RETENCIONICA = _RetencionIca
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_GM = _TrasladoGM
            .PEDIDO = _Pedido
            .ORDENCOMPRA = _OrdenCompra
            .ICOTERM = _IcoTerm
            .PUERTOEMBARQUE = _PuertoEmbarque
            .PUERTOLLEGADA = _PuertoLlegada
            .OBSERVACIONES = _Observaciones
            .OBSERVACIOND = _ObservacionD
            .OBSERVACIONT = _ObservacionT
            .OBSERVACIONC = _ObservacionC
            .OBSERVACION = _Observacion
            .PESONETO = _PesoNeto
            .PESOBRUTO = _PesoBruto
            .TOTALBULTOS = _TotalBultos
            .ORIGINARIA = _Originaria
            .PLAZO = _Plazo
            .TASACAMBIO = _TasaCambio
            .REMISION = _Remision
            .ANTICIPO = _Anticipo
            .CPAGO = _CPago
            .DIRECCIONENTREGA = _DireccionEntrega
            .SERIALES = _Seriales
            .DOCUMENTO = _Documento
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .ORDENPRODUCCION = _OrdenProduccion
            .FLETE = _Flete
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Reverses invoice Referencia, the invoice's primary key, which the detail lines also use in
    ''' NUMERO. Its detail lines are walked in ID order, and for each one a history record is
    ''' written and the matching sales total is reduced. Then CuentasxCobrar.Eliminar is called with
    ''' Referencia and Mes, and finally the header is marked annulled rather than deleted.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String, ByVal Mes As String)
        Dim objTransacciones As New Transacciones
        Dim objFacturas As New TBLFACTURAS
        Dim objDetalleFacturas As New TBLDETALLESFACTURAS
        Dim objCostoMercancia As New TBLMOVIMIENTOS
        Dim objcuentasxcobrar As New CuentasxCobrar
        ' The header is loaded first because the loop takes BODEGA, MES, NUMERO and CLAVEUSUARIO
        ' for every line from this row.
        objFacturas.LoadByPrimaryKey(Referencia)
        With objDetalleFacturas
            ' Load("AND") joins the where parameters with AND. Only the NUMERO filter is set, so
            ' every detail line of the invoice is loaded.
            .Where.NUMERO.Value = Referencia
            ' Ordering by ID makes the history records appear in the same order as the lines were
            ' entered.
            .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
            .Query.Load("AND")
        End With

        'AGREGAMOS LOS  MOVIMIENTOS AL HISTORIAL
        Dim obj As New Movimientos
        Dim objMovimientos As Movimientos
        Dim objHistorialMovimientos As HistorialMovimientos

        ' Do...Loop While runs its body once before testing MoveNext, so this check keeps an
        ' invoice with no detail lines from reading a row that does not exist.
        If objDetalleFacturas.RowCount > 0 Then
        Do
            ' New Movimientos and HistorialMovimientos objects are made for each line, so no
            ' values from the previous line carry into the history insert.
            objMovimientos = New Movimientos
            objHistorialMovimientos = New HistorialMovimientos
            With objHistorialMovimientos
                .Usuario = objFacturas.CLAVEUSUARIO
                .Numero = objFacturas.NUMERO
                .Fecha = Date.Now
                .Modulo = 1
                .Proceso = 4
                .Referencia = objDetalleFacturas.REFERENCIA
                .Bodega = objFacturas.BODEGA
                ' The opening balance is read from the kardex only when a movement record exists
                ' for this store, month, cost centre and reference; otherwise the line starts from
                ' 0.
                If objMovimientos.ValidarExistencia(objFacturas.BODEGA, objFacturas.MES, objDetalleFacturas.CCOSTOS, objDetalleFacturas.REFERENCIA) Then
                    .SaldoInicial = objCostoMercancia.CargarKardexSaldosPorBodegaB(objFacturas.MES, objDetalleFacturas.REFERENCIA, objFacturas.BODEGA)
                Else
                    .SaldoInicial = 0
                End If
                .Suma = objDetalleFacturas.CANTIDAD
                .Resta = 0
                ' The returned quantity is added to the opening balance. For example, an opening
                ' balance of 10 and CANTIDAD 3 give SaldoFinal 13, with Suma 3 and Resta 0.
                .SaldoFinal = .SaldoInicial + objDetalleFacturas.CANTIDAD
                .Insertar()
            End With
            ' The obj instance is shared by all iterations. ValidarExistencia is called on it
            ' before each change, and Modificar uses the same four keys, so the reduced Ventas
            ' belongs to this line's movement record.
            If obj.ValidarExistencia(objFacturas.BODEGA, objFacturas.MES, objDetalleFacturas.CCOSTOS, objDetalleFacturas.REFERENCIA) Then
                ' The sold quantity is taken back out of the sales total. For example, Ventas 8
                ' and CANTIDAD 3 leave 5.
                obj.Ventas -= objDetalleFacturas.CANTIDAD
                obj.Modificar(objFacturas.BODEGA, objFacturas.MES, objDetalleFacturas.CCOSTOS, objDetalleFacturas.REFERENCIA)
            End If
        Loop While objDetalleFacturas.MoveNext()
        End If

        ' Receivables are handled after the stock loop. Mes comes from the caller, not from the
        ' stored header.
        objcuentasxcobrar.Eliminar(Referencia, Mes)
        With objFacturas
            ' The header is loaded again by the same key before the annulled mark is set and
            ' saved.
            .LoadByPrimaryKey(Referencia)
            .ANULADO = 1
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when a TBLFACTURAS row exists with this primary key, false otherwise. Nothing is kept
    ''' in the instance.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim objClientes As New TBLFACTURAS
        objClientes.LoadByPrimaryKey(Numero)

        If objClientes.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns invoice headers, newest NUMERO first. An empty TerminalNueva or the literal
    ''' "SINTERMINAL" adds no filter, so all rows are returned. Any other value is loaded as a
    ''' terminal, and only rows whose DOCUMENTO equals that terminal's CONSECUTIVO are kept.
    ''' </summary>
    Public Function ListarTodos(ByVal TerminalNueva As String, ByVal Mes As String) As DataTable
        Dim objFacturas As New TBLFACTURAS
        Dim objTerminales As New Terminales
        With objFacturas
            ' The first two branches are left empty on purpose so that no where parameter is set
            ' and the query has no filter.
            If TerminalNueva = "" Then

            ElseIf TerminalNueva = "SINTERMINAL" Then

            Else
                objTerminales.Cargar(TerminalNueva)
                .Where.DOCUMENTO.Value = objTerminales.CONSECUTIVO
                .Where.DOCUMENTO.Operator = WhereParameter.Operand.Equal
            End If
            .Query.AddOrderBy("NUMERO", WhereParameter.Dir.DESC)
            .Query.Load("AND")
            ' DefaultView.ToTable hands back a new DataTable, so callers hold no live link to the
            ' dOOdads object.
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Resolves TerminalNueva to that terminal's CONSECUTIVO, or to "" when the name is empty. The
    ''' lookup itself is left to TBLFACTURAS.ListarFacturasPorNumero.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String, ByVal TerminalNueva As String) As DataTable
        Dim Terminal As String
        If TerminalNueva = "" Then
            Terminal = ""
        Else
            Dim objTerminal As New Terminales
            objTerminal.Cargar(TerminalNueva)
            Terminal = objTerminal.CONSECUTIVO
        End If
        Dim objFacturas As New TBLFACTURAS
        Return objFacturas.ListarFacturasPorNumero(Numero, Terminal)
    End Function

    ''' <summary>
    ''' Returns every invoice for the NIT passed in Numero, in ascending NUMERO order. The empty and
    ''' "SINTERMINAL" cases both filter only by NIT. Any other terminal name also requires DOCUMENTO
    ''' to equal that terminal's CONSECUTIVO, and the two conditions are joined with AND.
    ''' </summary>
    Public Function ListarPorNit(ByVal Numero As String, ByVal TerminalNueva As String) As DataTable
        Dim objFacturas As New TBLFACTURAS
        Dim objTerminales As New Terminales
        With objFacturas
            If TerminalNueva = "" Then
                .Where.NIT.Value = Numero
                .Where.NIT.Operator = WhereParameter.Operand.Equal
            ElseIf TerminalNueva = "SINTERMINAL" Then
                .Where.NIT.Value = Numero
                .Where.NIT.Operator = WhereParameter.Operand.Equal
            Else
                objTerminales.Cargar(TerminalNueva)
                .Where.NIT.Value = Numero
                .Where.NIT.Operator = WhereParameter.Operand.Equal
                .Where.DOCUMENTO.Operator = WhereParameter.Operand.Equal
                .Where.DOCUMENTO.Value = objTerminales.CONSECUTIVO
            End If
            .Query.AddOrderBy("NUMERO", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies the row with key Numero into every field, the reverse of InsertarEncabezado. It is
    ''' the way to get a complete in-memory header before calling ModificarEncabezado.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim objFacturas As New TBLFACTURAS
        With objFacturas
            .LoadByPrimaryKey(Numero)

            _Numero = .NUMERO
            _Mes = .MES
            _Anulado = .ANULADO
            _Fecha = .FECHA
            _Nit = .NIT
            _Vencimiento = .VENCIMIENTO
            _Vendedor = .VENDEDOR
            _Terminal = .TERMINAL
            _Valor = .VALOR
            _Descuento = .DESCUENTO
            _CodigoRetencion = .CODIGORETENCION
            _ReteFuente = .RETEFUENTE
            _AnticipoIva = .ANTICIPOIVA
            _Iva = .IVA
            _Bodega = .BODEGA
            _Espera = .ESPERA
            _Impreso = .IMPRESO
            _RetencionIca = .RETENCIONICA
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _TrasladoGM = .TRASLADO_GM
            _Pedido = .PEDIDO
            _OrdenCompra = .ORDENCOMPRA
            _IcoTerm = .ICOTERM
            _PuertoEmbarque = .PUERTOEMBARQUE
            _PuertoLlegada = .PUERTOLLEGADA
            _Observaciones = .OBSERVACIONES
            _ObservacionD = .OBSERVACIOND
            _ObservacionT = .OBSERVACIONT
            _ObservacionC = .OBSERVACIONC
            _Observacion = .OBSERVACION
            _PesoNeto = .PESONETO
            _PesoBruto = .PESOBRUTO
            _TotalBultos = .TOTALBULTOS
            _Originaria = .ORIGINARIA
            _Plazo = .PLAZO
            _TasaCambio = .TASACAMBIO
            _Remision = .REMISION
            _Anticipo = .ANTICIPO
            _CPago = .CPAGO
            _DireccionEntrega = .DIRECCIONENTREGA
            _Seriales = .SERIALES
            _Documento = .DOCUMENTO
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _OrdenProduccion = .ORDENPRODUCCION
            _Flete = .FLETE

        End With

    End Sub

    ''' <summary>
    ''' Gives back whatever number TBLFACTURAS.UltimoFacturaInsertada reports. No state is read or
    ''' changed here.
    ''' </summary>
    Public Function UltimaInsertada() As Integer
        Dim Numero As Integer
        Dim objFacturas As New TBLFACTURAS
        Numero = objFacturas.UltimoFacturaInsertada()
        Return Numero

    End Function

    ''' <summary>
    ''' Passes Sql and NombreTabla unchanged to TBLFACTURAS.CargarDataTableGenerico and returns its
    ''' table.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim objFacturas As New TBLFACTURAS
        Return objFacturas.CargarDataTableGenerico(Sql, NombreTabla)
    End Function

    ''' <summary>
    ''' Passes NombreTabla to the TBLFACTURAS method of the same name and returns its result.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim objFacturas As New TBLFACTURAS
        Return objFacturas.NombreColumnasGenerico(NombreTabla)
    End Function

    ''' <summary>
    ''' Creates one receivable in its own month for every invoice row, with no filtering. Each
    ''' receivable keeps the invoice's annulled mark and has zone "001".
    ''' </summary>
    Public Sub OrganizarCartera()
        Dim objFacturas As New TBLFACTURAS
        Dim objCuentas As New CuentasxCobrar
        objFacturas.LoadAll()
        ' Without this guard the Do loop would read field values from an empty table before
        ' MoveNext is first tested.
        If objFacturas.RowCount = 0 Then Exit Sub
        ' The same CuentasxCobrar object is reused for every row. Each field set below is assigned
        ' again before every InsertarEncabezado call, so none of them carry over from the previous
        ' invoice.
        Do
            With objCuentas
                .Numero = objFacturas.NUMERO
                .Zona = "001"
                .Mes = objFacturas.MES
                .Anulado = objFacturas.ANULADO
                .Nit = objFacturas.NIT
                .Fecha = objFacturas.FECHA
                .Vencimiento = objFacturas.VENCIMIENTO
                .Vendedor = objFacturas.VENDEDOR
                ' The receivable amount includes tax. Valor 1000 and Iva 190 give 1190.
                .Valor = objFacturas.VALOR + objFacturas.IVA
                .SaldoInicioMes = 0
                .Creditos = 0
                .Debitos = 0
                ' SaldoInicial 0 marks the receivable as raised in its own month, which is the
                ' branch CerrarMesCorrectamente uses to test Valor plus Debitos against Creditos.
                .SaldoInicial = 0
                .TasaCambio = 0
                .FechaCreacion = objFacturas.FECHACREACION
                .CuentaContable = "0"
                .InsertarEncabezado()
            End With
        Loop While objFacturas.MoveNext
    End Sub

    ''' <summary>
    ''' Rebuilds receivables for two fixed months and skips every other row. Invoices of the first
    ''' month become carried balances in the second month: Valor 0, opening balance VALOR + IVA, and
    ''' SaldoInicial 1. Invoices of the second month get a fresh receivable with the full amount in
    ''' Valor. Anulado is always written as False, whatever the invoice holds.
    ''' </summary>
    Public Sub OrganizarCarteraMayo()
        Dim objFacturas As New TBLFACTURAS
        Dim objCuentas As New CuentasxCobrar
        objFacturas.LoadAll()
        Do
            If objFacturas.MES = "201104" Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = "201105"
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = 0
                    ' The whole invoice amount is carried over. No credits or debits of the
                    ' earlier month are consulted, so partial payments are not netted out here.
                    .SaldoInicioMes = objFacturas.VALOR + objFacturas.IVA
                    .Creditos = 0
                    .Debitos = 0
                    ' SaldoInicial 1 puts the record in CerrarMesCorrectamente's carried-balance
                    ' branch, where the paid test uses Saldo_ini_mes.
                    .SaldoInicial = 1
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            ElseIf objFacturas.MES = "201105" Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = objFacturas.MES
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = objFacturas.VALOR + objFacturas.IVA
                    .SaldoInicioMes = 0
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 0
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            End If

        Loop While objFacturas.MoveNext
    End Sub

    ''' <summary>
    ''' Same shape as OrganizarCarteraMayo, shifted one month later. Rows of the earlier fixed month
    ''' become carried balances in the later one, rows of the later month get fresh receivables, and
    ''' all other rows are skipped.
    ''' </summary>
    Public Sub OrganizarCarteraJ()
        Dim objFacturas As New TBLFACTURAS
        Dim objCuentas As New CuentasxCobrar
        objFacturas.LoadAll()
        Do
            If objFacturas.MES = "201105" Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = "201106"
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = 0
                    .SaldoInicioMes = objFacturas.VALOR + objFacturas.IVA
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 1
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            ElseIf objFacturas.MES = "201106" Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = objFacturas.MES
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = objFacturas.VALOR + objFacturas.IVA
                    .SaldoInicioMes = 0
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 0
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            End If

        Loop While objFacturas.MoveNext
    End Sub

    ''' <summary>
    ''' Returns how many rows a primary-key lookup loads, which is 0 when the invoice is absent and
    ''' 1 when it exists. Assigning to the function name and then returning it gives the same value.
    ''' </summary>
    Public Function Cantidad(ByVal Numero As String) As Integer
        Dim objFacturas As New TBLFACTURAS
        With objFacturas
            .LoadByPrimaryKey(Numero)
            Cantidad = .RowCount
        End With
        Return Cantidad
    End Function

    ''' <summary>
    ''' Closes the month held in ControlMes. Every receivable of that month that is not fully paid
    ''' is copied into the next month as a carried balance, the work is confirmed, and then the
    ''' control month is moved forward. If an exception reaches the Catch, the transaction is
    ''' cancelled and the error is shown in a message box.
    ''' </summary>
    Public Sub CerrarMesCorrectamente()

        Dim mes, año As Integer
        Dim objCuentasxcobrar As New CuentasxCobrar
        Dim objCuentasxPagar As New CuentasxPagar
        Dim objCobrarTable As New TBLCUENTASXCOBRAR
        Dim objPagarTable As New TBLCUENTASXPAGAR
        Dim objMovimientos As New Movimientos
        Dim objCostoMercancia As New CostoMercancia
        Dim objMovimientosTable As New TBLMOVIMIENTOS

        Dim objTransacciones As New Transacciones
        ' The transaction is started before ControlMes is read, so the receivable inserts made in
        ' the loop below fall inside it.
        objTransacciones.Iniciar()

        Dim objControlMes As New ControlMes
        objControlMes.CargarControl()
        mes = objControlMes.Mes
        año = objControlMes.Año
        ' The next month rolls over the year. Month 12 becomes month 1 of año + 1, and any other
        ' month only adds 1 in the same year.
        Dim mesSiguiente As Integer = mes + 1
        Dim añoSiguiente As Integer = año
        If mesSiguiente > 12 Then
            mesSiguiente = 1
            añoSiguiente = año + 1
        End If
        ' Only rows whose Mes equals this year-and-month text take part in the close. Rows of
        ' other months are read but left untouched.
        Dim strMes As String = objControlMes.Año & objControlMes.Mes
        Try
            'Organizamos Cuentas Por Cobrar
            With objCobrarTable
                ' Inside this With, a bare dot refers to objCobrarTable. The nested With
                ' objCuentasxcobrar below changes that target, which is why its assignments name
                ' objCobrarTable explicitly.
                .LoadAll()
                Do
                    If .Mes = strMes Then
                        Dim NuevoMes As String
                        If .Saldo_inicial = 1 Then    'Si viene de saldos Iniciales
                            ' A carried row whose credits equal its opening balance plus debits is
                            ' treated as paid and is not copied forward.
                            If .Saldo_ini_mes + .Debitos = .Creditos Then      'Se encontraba cancelado al mes anterior
                            Else                     'No se encontraba cancelado y se organizan
                                ' Format pads the month to two digits, so month 4 becomes "04" and
                                ' NuevoMes is the four-digit year followed by it. For example,
                                ' with month 12 the year goes up by one and "01" is appended.
                                NuevoMes = añoSiguiente.ToString & Format(mesSiguiente, "00").ToString
                                With objCuentasxcobrar
                                    .Numero = objCobrarTable.Numero
                                    .Zona = objCobrarTable.Zona
                                    .Mes = NuevoMes
                                    .Anulado = False
                                    .Nit = objCobrarTable.Nit
                                    .Fecha = objCobrarTable.Fecha
                                    .Vencimiento = objCobrarTable.Vencimiento
                                    .Vendedor = objCobrarTable.Vendedor
                                    .Valor = 0
                                    ' The remaining balance becomes the new opening balance. For
                                    ' example, Saldo_ini_mes 100, Debitos 20 and Creditos 50 carry
                                    ' 70; with Creditos 120 the row is treated as paid and is not
                                    ' copied.
                                    .SaldoInicioMes = objCobrarTable.Saldo_ini_mes + objCobrarTable.Debitos - objCobrarTable.Creditos
                                    .Creditos = 0
                                    .Debitos = 0
                                    ' Valor is set to 0 and SaldoInicial to 1, so next month's
                                    ' close handles this record in the carried-balance branch
                                    ' above.
                                    .SaldoInicial = 1
                                    .TasaCambio = 0
                                    .FechaCreacion = objCobrarTable.FECHACREACION
                                    .CuentaContable = "130505"
                                    .InsertarEncabezado()
                                End With
                            End If
                        Else                          'Si la factura se generó en el mes
                            ' An invoice issued in this month counts as paid when its credits
                            ' equal its Valor plus debits. Only unpaid ones are copied forward.
                            If .Valor + .Debitos = .Creditos Then
                            Else                     'Se organizan Facturas si no han sido canceladas
                                ' Same next-month text as in the carried branch, built from the
                                ' same rolled-over month and year.
                                NuevoMes = añoSiguiente.ToString & Format(mesSiguiente, "00").ToString
                                With objCuentasxcobrar
                                    .Numero = objCobrarTable.Numero
                                    .Zona = objCobrarTable.Zona
                                    .Mes = NuevoMes
                                    .Anulado = False
                                    .Nit = objCobrarTable.Nit
                                    .Fecha = objCobrarTable.Fecha
                                    .Vencimiento = objCobrarTable.Vencimiento
                                    .Vendedor = objCobrarTable.Vendedor
                                    .Valor = 0
                                    ' For an invoice raised this month, the balance starts from
                                    ' Valor. Valor 500, Debitos 0 and Creditos 200 carry 300 into
                                    ' the next month.
                                    .SaldoInicioMes = objCobrarTable.Valor + objCobrarTable.Debitos - objCobrarTable.Creditos
                                    .Creditos = 0
                                    .Debitos = 0
                                    .SaldoInicial = 1
                                    .TasaCambio = 0
                                    .FechaCreacion = objCobrarTable.FECHACREACION
                                    .CuentaContable = "130505"
                                    .InsertarEncabezado()
                                End With
                            End If
                        End If
                    End If
                Loop While .MoveNext
                ' Confirmation comes after all rows are copied and before ControlMes is advanced,
                ' so an exception in the loop leaves the control month unchanged.
                objTransacciones.Confirmar()


                With objControlMes
                    ' Mes is stored as two-digit text and Año as the rolled-over year.
                    ' Modificar(1) writes the control record identified by 1.
                    .Mes = Format(mesSiguiente, "00").ToString
                    .Año = añoSiguiente
                    .Modificar(1)
                End With
                MsgBox("Mes cerrrado correctamente")
            End With
        Catch ex As Exception
            objTransacciones.Cancelar()
            MsgBox(ex.ToString())
        End Try

    End Sub


    ''' <summary>
    ''' Builds fresh receivables only for the invoices whose NUMERO equals one of three fixed
    ''' values; every other row is skipped. The three branches are identical apart from the number
    ''' tested. Each receivable uses the invoice's own month and VALOR + IVA, and Anulado is written
    ''' as False.
    ''' </summary>
    Public Sub OrganizarCartera464748()
        Dim objFacturas As New TBLFACTURAS
        Dim objCuentas As New CuentasxCobrar
        objFacturas.LoadAll()
        Do
            If objFacturas.NUMERO = 46 Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = objFacturas.MES
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = objFacturas.VALOR + objFacturas.IVA
                    .SaldoInicioMes = 0
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 0
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            ElseIf objFacturas.NUMERO = 47 Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = objFacturas.MES
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = objFacturas.VALOR + objFacturas.IVA
                    .SaldoInicioMes = 0
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 0
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            ElseIf objFacturas.NUMERO = 48 Then
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = objFacturas.MES
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = objFacturas.VALOR + objFacturas.IVA
                    .SaldoInicioMes = 0
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 0
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            End If
        Loop While objFacturas.MoveNext
    End Sub

    ''' <summary>
    ''' Builds receivables for every invoice row into one fixed month. Rows already in that month
    ''' get a fresh receivable with Valor set to VALOR + IVA. All other rows, from any month, are
    ''' carried into it with Valor 0, opening balance VALOR + IVA and SaldoInicial 1, without
    ''' looking at credits or debits.
    ''' </summary>
    Public Sub OrganizarCarteraJulio()
        Dim objFacturas As New TBLFACTURAS
        Dim objCuentas As New CuentasxCobrar
        objFacturas.LoadAll()
        Do
            If objFacturas.MES = "201107" Then

                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = objFacturas.MES
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = objFacturas.VALOR + objFacturas.IVA
                    .SaldoInicioMes = 0
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 0
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            Else
                ' Rows of every other month fall into this branch, so each of them produces
                ' exactly one carried record in the fixed month.
                With objCuentas
                    .Numero = objFacturas.NUMERO
                    .Zona = "001"
                    .Mes = "201107"
                    .Anulado = False
                    .Nit = objFacturas.NIT
                    .Fecha = objFacturas.FECHA
                    .Vencimiento = objFacturas.VENCIMIENTO
                    .Vendedor = objFacturas.VENDEDOR
                    .Valor = 0
                    .SaldoInicioMes = objFacturas.VALOR + objFacturas.IVA
                    .Creditos = 0
                    .Debitos = 0
                    .SaldoInicial = 1
                    .TasaCambio = 0
                    .FechaCreacion = objFacturas.FECHACREACION
                    .CuentaContable = "0"
                    .InsertarEncabezado()
                End With
            End If
        Loop While objFacturas.MoveNext
    End Sub

#End Region

End Class
