' Holds one temporary invoice header as plain properties and moves it to and from the
' TBLFACTURASTMP table through the CapaDatos entities. Inserts, updates and deletes each run
' inside a Transacciones object that is confirmed on success, or cancelled with the exception
' rethrown on failure. Reads return DataTables or copy a row back into the private fields.
' CargarEncabezado fills the fields from a row and ModificarEncabezado writes them back by key, so
' the two pair for an edit. The later routines scan TBLFACTURASTMP or TBLCUENTASXCOBRAR row by row
' and feed one reused CuentasxCobrar object, which turns each row into a receivable entry: either
' a new charge or a carried opening balance flagged by SaldoInicial 1.
Imports CapaDatos

Public Class FacturasTMP

    ''' <summary>
    ''' Key of the header row. Only InsertarEncabezado writes this field to NUMERO. Both update
    ''' methods take the key as an argument and never write NUMERO, and CargarEncabezado overwrites
    ''' this field with the key read from the loaded row.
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
    ''' Stored as text in MES. The cartera routines below compare MES against fixed string literals,
    ''' so a row is picked up only when its stored text matches a literal exactly.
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
    ''' Stored in VALOR. The cartera routines read that column back and add IVA to it to get the
    ''' amount a receivable starts with.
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

    ''' <summary>
    ''' Stored in IVA. Every cartera routine adds it to VALOR, so the receivable amounts include it.
    ''' </summary>
    Private _Iva As Decimal
    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal value As Decimal)
            _Iva = value
        End Set
    End Property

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

    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal value As String)
            _ClaveUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the column TRASLADO_GM. The underscore differs from the field name, and the same
    ''' pairing is used in the insert, both updates and CargarEncabezado.
    ''' </summary>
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

    Private _Documento As String
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal value As String)
            _Documento = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the column NUM_DOC_ESPERA, not to a column named after the field.
    ''' </summary>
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

    Private _FormaPago As String
    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal value As String)
            _FormaPago = value
        End Set
    End Property

    Private _Domicilio As String
    Public Property Domicilio() As String
        Get
            Return _Domicilio
        End Get
        Set(ByVal value As String)
            _Domicilio = value
        End Set
    End Property

    Private _Recibido As Decimal
    Public Property Recibido() As Decimal
        Get
            Return _Recibido
        End Get
        Set(ByVal value As Decimal)
            _Recibido = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the column DEVUELTO, so a search for the field name alone will not find the column.
    ''' </summary>
    Private _Devuelta As Decimal
    Public Property Devuelta() As Decimal
        Get
            Return _Devuelta
        End Get
        Set(ByVal value As Decimal)
            _Devuelta = value
        End Set
    End Property

    Private _Propina As Decimal
    Public Property Propina() As Decimal
        Get
            Return _Propina
        End Get
        Set(ByVal value As Decimal)
            _Propina = value
        End Set
    End Property

    Private _PropinaEfectivo As Integer
    Public Property PropinaEfectivo() As Integer
        Get
            Return _PropinaEfectivo
        End Get
        Set(ByVal value As Integer)
            _PropinaEfectivo = value
        End Set
    End Property

    Private _ValorDomicilio As Decimal
    Public Property ValorDomicilio() As Decimal
        Get
            Return _ValorDomicilio
        End Get
        Set(ByVal value As Decimal)
            _ValorDomicilio = value
        End Set
    End Property

    Private _Mesa As String
    Public Property Mesa() As String
        Get
            Return _Mesa
        End Get
        Set(ByVal value As String)
            _Mesa = value
        End Set
    End Property

#Region "Facturas temporales"

    ''' <summary>
    ''' Adds a new header row with every field of this object, including NUMERO, which the caller
    ''' must set as the key. If anything fails, such as Save rejecting a duplicate NUMERO, the
    ''' transaction is cancelled and the error is raised to the caller.
    ''' </summary>
    Public Sub InsertarEncabezado()
        ' IniciarNoConfirmado opens the unit of work, and exactly one of Confirmar or Cancelar
        ' closes it on each path out of the Try.
        Dim Trans As New Transacciones
        Trans.IniciarNoConfirmado()
        Try
            ' A fresh entity on every call, so no rows from an earlier call are pending when Save
            ' runs.
            Dim Facturas As New TBLFACTURASTMP
            With Facturas
                ' AddNew appends an empty row for the assignments below to fill, and Save then
                ' writes that row as an insert.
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
                .FORMAPAGO = _FormaPago
                .DOMICILIO = _Domicilio
                .RECIBIDO = _Recibido
                .DEVUELTO = _Devuelta
                .PROPINA = _Propina
                .PROPINAEFECTIVO = _PropinaEfectivo
                .VALORDOMICILIO = _ValorDomicilio
                .MESA = _Mesa
                ' Save is the only database write here. It sits inside the Try so that a rejection
                ' reaches the Catch and Confirmar is skipped.
                .Save()
            End With
            Trans.Confirmar()
        Catch ex As Exception
            Trans.Cancelar()
            ' A bare Throw rethrows the same exception with its original stack trace, after the
            ' transaction has been cancelled.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row whose key is Numero with this object's fields. A
    ''' failure, such as a Numero with no row, cancels the transaction and is raised to the caller.
    ''' </summary>
    Public Sub ModificarEncabezadoConexion(ByVal Numero As String)
        Dim Trans As New Transacciones
        Trans.IniciarNoConfirmado()
        Try
            Dim Facturas As New TBLFACTURASTMP
            With Facturas
                ' LoadByPrimaryKey positions the entity on the existing row, so the assignments
                ' below change that row and Save issues an update instead of an insert. NUMERO is
                ' never reassigned. The argument, not the Numero property, picks the row, and the
                ' stored key stays as it was.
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
                .FORMAPAGO = _FormaPago
                .DOMICILIO = _Domicilio
                .RECIBIDO = _Recibido
                .DEVUELTO = _Devuelta
                .PROPINA = _Propina
                .PROPINAEFECTIVO = _PropinaEfectivo
                .VALORDOMICILIO = _ValorDomicilio
                .MESA = _Mesa
                ' Writes all columns assigned above in one Save, inside the same transaction that
                ' Confirmar or Cancelar then closes.
                .Save()
            End With
            Trans.Confirmar()
        Catch ex As Exception
            Trans.Cancelar()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same sequence as ModificarEncabezadoConexion: load the row by the Numero argument,
    ''' overwrite every column except NUMERO with this object's fields, Save, then confirm, or
    ''' cancel and rethrow. Fields that were never set are written as well. For example, a Fecha
    ''' never assigned is saved as the default Date value, replacing the stored date. Call
    ''' CargarEncabezado first when only some values should change.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Trans As New Transacciones
        Trans.IniciarNoConfirmado()
        Try
            Dim Facturas As New TBLFACTURASTMP
            With Facturas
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
                .FORMAPAGO = _FormaPago
                .DOMICILIO = _Domicilio
                .RECIBIDO = _Recibido
                .DEVUELTO = _Devuelta
                .PROPINA = _Propina
                .PROPINAEFECTIVO = _PropinaEfectivo
                .VALORDOMICILIO = _ValorDomicilio
                .MESA = _Mesa
                ' A single Save writes every column assigned above. A failure here is caught
                ' below, where the transaction is cancelled and the exception is rethrown.
                .Save()
            End With
            Trans.Confirmar()
        Catch ex As Exception
            Trans.Cancelar()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the header row with key Referencia. DeleteAll marks the loaded rows and Save applies
    ''' the delete. A failure cancels the transaction and is raised to the caller.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim Trans As New Transacciones
        Trans.IniciarNoConfirmado()
        Try
            Dim _FacturasTMP As New TBLFACTURASTMP
            Dim _DetallesFacturasTMP As New TBLDETALLESFACTURAS
            Dim _MovimientosTMP As New TBLMOVIMIENTOS
            With _FacturasTMP
                .LoadByPrimaryKey(Referencia)
                .DeleteAll()
                .Save()
            End With
            Trans.Confirmar()
        Catch ex As Exception
            Trans.Cancelar()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether a header with key Numero exists: it loads by primary key and returns True
    ''' when at least one row came back. It writes nothing, so it opens no transaction. It can be
    ''' called before InsertarEncabezado to avoid the failure that Save raises on a key already in
    ''' use.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim _FacturasTMP As New TBLFACTURASTMP
        _FacturasTMP.LoadByPrimaryKey(Numero)
        If _FacturasTMP.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads every header, orders it by NUMERO descending, and returns the rows as a DataTable
    ''' built from the entity's default view. The caller gets the data without holding the entity.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim _FacturasTMP As New TBLFACTURASTMP
        With _FacturasTMP
            .Query.AddOrderBy(TBLFACTURASTMP.ColumnNames.NUMERO, MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim _FacturasTMP As New TBLFACTURASTMP
        With _FacturasTMP
            ' Wrapping the text in % makes the Like filter match it anywhere in NUMERO. For
            ' example, "12" matches "12", "312" and "1205". An empty argument becomes "%%", which
            ' matches every non-null NUMERO.
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            .Where.NUMERO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            ' Results come back ordered by NUMERO ascending, the reverse of ListarTodos.
            .Query.AddOrderBy(TBLFACTURASTMP.ColumnNames.NUMERO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Fills every private field from the row with key Numero, the reverse of the mapping in
    ''' InsertarEncabezado. It opens no transaction and writes nothing, and fields keep only what
    ''' this row supplies.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim _FacturasTMP As New TBLFACTURASTMP
        With _FacturasTMP
            .LoadByPrimaryKey(Numero)
            ' _Numero is taken from the loaded row rather than from the argument, so after this
            ' call the Numero property holds the key as stored.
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
            _FormaPago = .FORMAPAGO
            _Domicilio = .DOMICILIO
            _Recibido = .RECIBIDO
            _Devuelta = .DEVUELTO
            _Propina = .PROPINA
            _PropinaEfectivo = .PROPINAEFECTIVO
            _ValorDomicilio = .VALORDOMICILIO
            _Mesa = .MESA
        End With
    End Sub

    ''' <summary>
    ''' Delegates to TBLFACTURAS, not the temporary table, and returns whatever
    ''' UltimoFacturaInsertada reports.
    ''' </summary>
    Public Function UltimaInsertada() As Integer
        Dim _Facturas As New TBLFACTURAS
        Return _Facturas.UltimoFacturaInsertada()
    End Function

    ''' <summary>
    ''' Passes the Sql text and the table name unchanged to TBLFACTURAS.CargarDataTableGenerico and
    ''' returns its DataTable. Nothing here checks or alters the query.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim _Facturas As New TBLFACTURAS
        Return _Facturas.CargarDataTableGenerico(Sql, NombreTabla)
    End Function

    ''' <summary>
    ''' Delegates to TBLFACTURAS.NombreColumnasGenerico and returns its DataTable for the named
    ''' table as is.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim _Facturas As New TBLFACTURAS
        Return _Facturas.NombreColumnasGenerico(NombreTabla)
    End Function

    ''' <summary>
    ''' Copies every temporary invoice into receivables as a charge of its own MES. Valor is VALOR
    ''' plus IVA, the balance and movement fields start at 0, SaldoInicial is 0, and Zona and
    ''' CuentaContable get fixed strings. No transaction is opened here, so an exception from
    ''' InsertarEncabezado leaves this method at that row.
    ''' </summary>
    Public Sub OrganizarCartera()

        Dim Facturas As New TBLFACTURASTMP
        ' One instance is refilled on every pass. Each property shown is assigned before each
        ' InsertarEncabezado call, so the previous row's values are always overwritten first.
        Dim CuentasxCobrar As New CuentasxCobrar

        Facturas.LoadAll()
        ' This check is needed because the Do...Loop While below runs its body once before
        ' MoveNext is tested. With no rows loaded, that first pass would read columns with no
        ' current row.
        If Facturas.RowCount = 0 Then Exit Sub
        ' LoadAll leaves the entity on its first row. Each pass reads the current row, and
        ' MoveNext advances to the next one, returning False after the last row, which ends the
        ' loop.
        Do
            CuentasxCobrar.Numero = Facturas.NUMERO
            CuentasxCobrar.Zona = "001"
            CuentasxCobrar.Mes = Facturas.MES
            ' ANULADO is copied as stored here, whereas every routine below sets Anulado to False.
            CuentasxCobrar.Anulado = Facturas.ANULADO
            CuentasxCobrar.Nit = Facturas.NIT
            CuentasxCobrar.Fecha = Facturas.FECHA
            CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
            CuentasxCobrar.Vendedor = Facturas.VENDEDOR
            ' Example: VALOR 2000 and IVA 380 give a receivable Valor of 2380.
            CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
            CuentasxCobrar.SaldoInicioMes = 0
            CuentasxCobrar.Creditos = 0
            CuentasxCobrar.Debitos = 0
            CuentasxCobrar.SaldoInicial = 0
            CuentasxCobrar.TasaCambio = 0
            CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
            CuentasxCobrar.CuentaContable = "0"
            CuentasxCobrar.InsertarEncabezado()
        Loop While Facturas.MoveNext
    End Sub

    ''' <summary>
    ''' Builds receivables for two MES values only. Rows in the first value are written under the
    ''' second as opening balances, rows already in the second are written as charges of that MES,
    ''' and rows with any other MES are skipped.
    ''' </summary>
    Public Sub OrganizarCarteraMayo()

        Dim Facturas As New TBLFACTURASTMP
        Dim CuentasxCobrar As New CuentasxCobrar

        Facturas.LoadAll()
        Do
            If Facturas.MES = "201104" Then ' Abril

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                ' The entry keeps the invoice's Numero but is filed under the second MES value.
                ' Valor 0 with SaldoInicial 1 marks it as a carried balance, which is the shape
                ' CerrarMesCorrectamente tests for when it reads Saldo_ini_mes instead of Valor.
                CuentasxCobrar.Mes = "201105"
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = 0
                ' Example: VALOR 2000 and IVA 380 give SaldoInicioMes 2380 with Valor 0. This is
                ' the opposite placement to the charge branch below.
                CuentasxCobrar.SaldoInicioMes = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 1
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()

            ElseIf Facturas.MES = "201105" Then ' Mayo

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = Facturas.MES
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                ' Charge branch: the full amount goes in Valor, with SaldoInicioMes 0 and
                ' SaldoInicial 0, as in OrganizarCartera except that Anulado is set to False.
                CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.SaldoInicioMes = 0
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 0
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()
            End If
        Loop While Facturas.MoveNext
    End Sub

    ''' <summary>
    ''' Uses the same two-branch scheme as OrganizarCarteraMayo, moved on by one MES value. Rows of
    ''' the first literal are carried into the second as opening balances, rows already in the
    ''' second become its charges, and all other rows are skipped.
    ''' </summary>
    Public Sub OrganizarCarteraJ()

        Dim Facturas As New TBLFACTURASTMP
        Dim CuentasxCobrar As New CuentasxCobrar

        Facturas.LoadAll()
        Do
            If Facturas.MES = "201105" Then ' Mayo

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                ' Carried entry: filed under the target MES with Valor 0 and the invoice total as
                ' SaldoInicioMes, flagged by SaldoInicial 1.
                CuentasxCobrar.Mes = "201106"
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = 0
                CuentasxCobrar.SaldoInicioMes = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 1
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()
            ElseIf Facturas.MES = "201106" Then

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = Facturas.MES
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                ' Charge entry of the target MES itself: the total sits in Valor and the carry
                ' fields stay at 0.
                CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.SaldoInicioMes = 0
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 0
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()
            End If
        Loop While Facturas.MoveNext
    End Sub

    ''' <summary>
    ''' Rolls open receivables of one MES into the next. Each TBLCUENTASXCOBRAR row of the source
    ''' MES whose amount is not fully matched by Creditos gets a new entry in the target MES, with
    ''' the remainder as SaldoInicioMes, SaldoInicial 1 and a fixed CuentaContable. Unlike the
    ''' methods above, it runs all inserts in one transaction. On error it cancels and shows the
    ''' exception text in a message box instead of rethrowing.
    ''' </summary>
    Public Sub CerrarMesCorrectamente()

        Dim CuentasxCobrar As New CuentasxCobrar
        ' Two objects are used: the TBLCUENTASXCOBRAR entity is the cursor over existing rows, and
        ' the CuentasxCobrar instance is refilled and inserted for each row that still owes.
        Dim _CuentasxCobrar As New TBLCUENTASXCOBRAR

        Dim Trans As New Transacciones
        ' This calls Iniciar, not IniciarNoConfirmado as the header methods do. Every
        ' InsertarEncabezado call in the loop runs before the single Confirmar at the end.
        Trans.Iniciar()
        Try
            _CuentasxCobrar.LoadAll()
            Do
                If _CuentasxCobrar.Mes = "201111" Then

                    ' SaldoInicial 1 marks a row that was itself carried in, so its amount owed
                    ' sits in Saldo_ini_mes. Otherwise the row is a charge of the month and the
                    ' amount is in Valor.
                    If _CuentasxCobrar.Saldo_inicial = 1 Then
                        ' Equality means Creditos exactly matched the opening balance, so nothing
                        ' is carried. Example: Saldo_ini_mes 700 with Creditos 700 writes no
                        ' entry, while Creditos 650 writes one with 50.
                        If _CuentasxCobrar.Saldo_ini_mes = _CuentasxCobrar.Creditos Then


                        Else
                            CuentasxCobrar.Numero = _CuentasxCobrar.Numero
                            CuentasxCobrar.Zona = _CuentasxCobrar.Zona
                            CuentasxCobrar.Mes = "201112"
                            CuentasxCobrar.Anulado = False
                            CuentasxCobrar.Nit = _CuentasxCobrar.Nit
                            CuentasxCobrar.Fecha = _CuentasxCobrar.Fecha
                            CuentasxCobrar.Vencimiento = _CuentasxCobrar.Vencimiento
                            CuentasxCobrar.Vendedor = _CuentasxCobrar.Vendedor
                            CuentasxCobrar.Valor = 0
                            ' The carried amount is the opening balance less Creditos. For
                            ' example, Saldo_ini_mes 500 with Creditos 200 writes SaldoInicioMes
                            ' 300 in 201112.
                            CuentasxCobrar.SaldoInicioMes = _CuentasxCobrar.Saldo_ini_mes - _CuentasxCobrar.Creditos
                            CuentasxCobrar.Creditos = 0
                            CuentasxCobrar.Debitos = 0
                            CuentasxCobrar.SaldoInicial = 1
                            CuentasxCobrar.TasaCambio = 0
                            CuentasxCobrar.FechaCreacion = _CuentasxCobrar.FECHACREACION
                            CuentasxCobrar.CuentaContable = "130505"
                            CuentasxCobrar.InsertarEncabezado()

                        End If

                    Else

                        ' The same test for charge rows. For example, Valor 800 with Creditos 800
                        ' is skipped, and Valor 800 with Creditos 300 carries 500.
                        If _CuentasxCobrar.Valor = _CuentasxCobrar.Creditos Then


                        Else

                            CuentasxCobrar.Numero = _CuentasxCobrar.Numero
                            CuentasxCobrar.Zona = _CuentasxCobrar.Zona
                            CuentasxCobrar.Mes = "201112"
                            CuentasxCobrar.Anulado = False
                            CuentasxCobrar.Nit = _CuentasxCobrar.Nit
                            CuentasxCobrar.Fecha = _CuentasxCobrar.Fecha
                            CuentasxCobrar.Vencimiento = _CuentasxCobrar.Vencimiento
                            CuentasxCobrar.Vendedor = _CuentasxCobrar.Vendedor
                            CuentasxCobrar.Valor = 0
                            ' This reads Valor from the 201111 row being scanned, not the 0 just
                            ' assigned to the outgoing object. For example, Valor 1190 with
                            ' Creditos 190 becomes SaldoInicioMes 1000 in 201112.
                            CuentasxCobrar.SaldoInicioMes = _CuentasxCobrar.Valor - _CuentasxCobrar.Creditos
                            CuentasxCobrar.Creditos = 0
                            CuentasxCobrar.Debitos = 0
                            CuentasxCobrar.SaldoInicial = 1
                            CuentasxCobrar.TasaCambio = 0
                            CuentasxCobrar.FechaCreacion = _CuentasxCobrar.FECHACREACION
                            CuentasxCobrar.CuentaContable = "130505"
                            CuentasxCobrar.InsertarEncabezado()
                        End If


                    End If
                End If

            Loop While _CuentasxCobrar.MoveNext

            ' Reached only when every row has been visited without an exception. The message is
            ' shown after the commit.
            Trans.Confirmar()
            MsgBox("Mes cerrrado correctamente")

        Catch ex As Exception
            ' The cancel runs before the message, and the exception is not rethrown, so the caller
            ' returns normally on failure too.
            Trans.Cancelar()
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts receivable charges only for invoices whose NUMERO equals 46, 47 or 48. The three
    ''' branches assign identical values: a charge of the invoice's own MES, with Valor as VALOR
    ''' plus IVA, Anulado False and SaldoInicial 0. Rows with any other NUMERO are passed over.
    ''' </summary>
    Public Sub OrganizarCartera464748()

        Dim Facturas As New TBLFACTURASTMP
        Dim CuentasxCobrar As New CuentasxCobrar

        Facturas.LoadAll()
        Do
            If Facturas.NUMERO = 46 Then

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = Facturas.MES
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.SaldoInicioMes = 0
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 0
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()

            ElseIf Facturas.NUMERO = 47 Then

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = Facturas.MES
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.SaldoInicioMes = 0
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 0
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()

            ElseIf Facturas.NUMERO = 48 Then

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = Facturas.MES
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.SaldoInicioMes = 0
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 0
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()
            End If
        Loop While Facturas.MoveNext
    End Sub

    ''' <summary>
    ''' Unlike the other month routines, this one inserts an entry for every row. Rows whose MES
    ''' equals the literal become charges of that MES, and all remaining rows, whatever their MES,
    ''' are filed into that same MES as opening balances.
    ''' </summary>
    Public Sub OrganizarCarteraJulio()

        Dim Facturas As New TBLFACTURASTMP
        Dim CuentasxCobrar As New CuentasxCobrar

        Facturas.LoadAll()
        Do
            If Facturas.MES = "201107" Then ' Julio

                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = Facturas.MES
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.SaldoInicioMes = 0
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 0
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()
            Else

                ' Fallback branch: a row of any other MES becomes a carried balance of the target
                ' MES. For example, VALOR 500 and IVA 95 give SaldoInicioMes 595, Valor 0 and
                ' SaldoInicial 1.
                CuentasxCobrar.Numero = Facturas.NUMERO
                CuentasxCobrar.Zona = "001"
                CuentasxCobrar.Mes = "201107"
                CuentasxCobrar.Anulado = False
                CuentasxCobrar.Nit = Facturas.NIT
                CuentasxCobrar.Fecha = Facturas.FECHA
                CuentasxCobrar.Vencimiento = Facturas.VENCIMIENTO
                CuentasxCobrar.Vendedor = Facturas.VENDEDOR
                CuentasxCobrar.Valor = 0
                CuentasxCobrar.SaldoInicioMes = Facturas.VALOR + Facturas.IVA
                CuentasxCobrar.Creditos = 0
                CuentasxCobrar.Debitos = 0
                CuentasxCobrar.SaldoInicial = 1
                CuentasxCobrar.TasaCambio = 0
                CuentasxCobrar.FechaCreacion = Facturas.FECHACREACION
                CuentasxCobrar.CuentaContable = "0"
                CuentasxCobrar.InsertarEncabezado()

            End If

        Loop While Facturas.MoveNext
    End Sub

#End Region
End Class
