''' <summary>
''' Holds one invoice header in private fields and moves it between those fields and the invoice
''' tables, either through the CapaDatos.TBLFACTURASR entity or, in the methods ending in T, through
''' direct SqlClient commands on TBLFACTURAS. The loaders overwrite the shared fields from a stored
''' row, the setters let a caller change them, and InsertarEncabezado or ModificarEncabezado write
''' the whole set back, so an edit is normally load, change properties, then save. The Organizar
''' methods and CerrarMesCorrectamente ignore these fields: they scan whole tables and add
''' receivables rows through one reused CuentasxCobrar object. The remaining functions look up, list
''' or forward to TBLFACTURAS.
''' </summary>
Public Class FacturasR
    ''' <summary>
    ''' Written into NUMERO by both insert methods. ModificarEncabezado, ValidarExistencia and the
    ''' loaders take the number as a parameter instead, so this field is not their lookup key;
    ''' CargarEncabezado and CargarEncabezadoT overwrite it with the loaded row's NUMERO.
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
    ''' Kept as text. The Organizar methods and CerrarMesCorrectamente pick rows by exact string
    ''' equality of MES with fixed literals, so a month stored in any other format or padding
    ''' matches no branch and is skipped.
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
    ''' Eliminar flags ANULADO on the stored row through the entity, not through this field, so an
    ''' object loaded before Eliminar still reports the old value until it is loaded again.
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

    ''' <summary>
    ''' Fecha, Vencimiento and FechaCreacion are sent to InsertarEncabezadoT as SqlDbType.DateTime
    ''' parameters; a Date left at its type default lies below the range SQL Server's datetime
    ''' accepts, so these must be set before that insert runs.
    ''' </summary>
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
    ''' The receivables methods add VALOR and IVA to get the amount owed; with VALOR 1000 and IVA
    ''' 190 the receivables row gets 1190.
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
    ''' The second addend in VALOR + IVA used by every receivables row built in this class.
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

    ''' <summary>
    ''' Integer rather than Boolean, and sent as SqlDbType.Int by InsertarEncabezadoT.
    ''' </summary>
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
    ''' The property name differs from its column: it maps to TRASLADO_GM in every insert, update
    ''' and load.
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

    ''' <summary>
    ''' The invoice's own rate; every receivables row built here gets TasaCambio 0 instead of this
    ''' value.
    ''' </summary>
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
    ''' Maps to the NUM_DOC_ESPERA column, whose name differs from the property.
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

    ''' <summary>
    ''' In InsertarEncabezadoT the column and VALUES lists put DOMICILIO before FORMAPAGO; that
    ''' order only has to agree between the two lists, because parameters are matched by name.
    ''' </summary>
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
    ''' Maps to the DEVUELTO column, whose name differs from the field.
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

    ''' <summary>
    ''' Integer, while Propina is Decimal; InsertarEncabezadoT sends it as SqlDbType.Int.
    ''' </summary>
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

    ''' <summary>
    ''' Last column in every mapping. Adding a column means updating InsertarEncabezado, the column
    ''' list, VALUES list and parameters of InsertarEncabezadoT, ModificarEncabezado,
    ''' CargarEncabezado and CargarEncabezadoT, or the new field silently stays out of that path.
    ''' </summary>
    Private _Mesa As String
    Public Property Mesa() As String
        Get
            Return _Mesa
        End Get
        Set(ByVal value As String)
            _Mesa = value
        End Set
    End Property

    ''' <summary>
    ''' Appends a new row through the TBLFACTURASR entity with every field of this object, NUMERO
    ''' included, so _Numero must be set first; nothing is returned and any error from Save reaches
    ''' the caller.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Entidad As New CapaDatos.TBLFACTURASR
        With Entidad
            ' AddNew opens the row that the following assignments fill and that Save then writes;
            ' assignments made without it would have no new row to land on.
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
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Inserts the same field set into TBLFACTURAS with one parameterized INSERT, so values travel
    ''' as parameters and never become part of the SQL text. The connection comes from the
    ''' MiConnectionString entry in the configuration file; if that entry is absent the
    ''' ConnectionStrings lookup returns Nothing and the ToString call throws before any SQL runs.
    ''' </summary>
    Public Sub InsertarEncabezadoT()

        'Creamos un commando para la consulta
        Dim Comando As New SqlClient.SqlCommand()
        Dim sqlQuery As String
        'Creamos un Stringbuilder para crear la sentezia sql
        Dim sqlInsert As New System.Text.StringBuilder()

        ' The column list and the VALUES list must stay in the same positional order, since SQL
        ' pairs them by position; each @name in VALUES must also get a Parameters.Add below, or
        ' SQL Server rejects the command for an undeclared variable.
        sqlInsert.Append("INSERT INTO TBLFACTURAS")
        sqlInsert.Append("( ")
        sqlInsert.Append("NUMERO,")
        sqlInsert.Append("MES,")
        sqlInsert.Append("ANULADO,")
        sqlInsert.Append("FECHA,")
        sqlInsert.Append("NIT,")
        sqlInsert.Append("VENCIMIENTO,")
        sqlInsert.Append("VENDEDOR,")
        sqlInsert.Append("TERMINAL,")
        sqlInsert.Append("VALOR,")
        sqlInsert.Append("DESCUENTO,")
        sqlInsert.Append("CODIGORETENCION,")
        sqlInsert.Append("RETEFUENTE,")
        sqlInsert.Append("ANTICIPOIVA,")
        sqlInsert.Append("IVA,")
        sqlInsert.Append("BODEGA,")
        sqlInsert.Append("ESPERA,")
        sqlInsert.Append("IMPRESO,")
        sqlInsert.Append("RETENCIONICA,")
        sqlInsert.Append("FECHACREACION,")
        sqlInsert.Append("CLAVEUSUARIO,")
        sqlInsert.Append("TRASLADO_GM,")
        sqlInsert.Append("PEDIDO,")
        sqlInsert.Append("ORDENCOMPRA,")
        sqlInsert.Append("ICOTERM,")
        sqlInsert.Append("PUERTOEMBARQUE,")
        sqlInsert.Append("PUERTOLLEGADA,")
        sqlInsert.Append("OBSERVACIONES,")
        sqlInsert.Append("OBSERVACIOND,")
        sqlInsert.Append("OBSERVACIONT,")
        sqlInsert.Append("OBSERVACIONC,")
        sqlInsert.Append("OBSERVACION,")
        sqlInsert.Append("PESONETO,")
        sqlInsert.Append("PESOBRUTO,")
        sqlInsert.Append("TOTALBULTOS,")
        sqlInsert.Append("ORIGINARIA,")
        sqlInsert.Append("PLAZO,")
        sqlInsert.Append("TASACAMBIO,")
        sqlInsert.Append("REMISION,")
        sqlInsert.Append("ANTICIPO,")
        sqlInsert.Append("CPAGO,")
        sqlInsert.Append("DIRECCIONENTREGA,")
        sqlInsert.Append("SERIALES,")
        sqlInsert.Append("DOCUMENTO,")
        sqlInsert.Append("NUM_DOC_ESPERA,")
        sqlInsert.Append("ZONA,")
        sqlInsert.Append("DOMICILIO,")
        sqlInsert.Append("FORMAPAGO,")
        sqlInsert.Append("PROPINA,")
        sqlInsert.Append("DEVUELTO,")
        sqlInsert.Append("RECIBIDO,")
        sqlInsert.Append("VALORDOMICILIO,")
        sqlInsert.Append("PROPINAEFECTIVO,")
        ' Last entry, so it carries no trailing comma; a column added after it needs a comma added
        ' here and in the VALUES list.
        sqlInsert.Append("MESA")
        sqlInsert.Append(") ")
        sqlInsert.Append(" VALUES ")
        sqlInsert.Append("( ")
        sqlInsert.Append("@NUMERO,")
        sqlInsert.Append("@MES,")
        sqlInsert.Append("@ANULADO,")
        sqlInsert.Append("@FECHA,")
        sqlInsert.Append("@NIT,")
        sqlInsert.Append("@VENCIMIENTO,")
        sqlInsert.Append("@VENDEDOR,")
        sqlInsert.Append("@TERMINAL,")
        sqlInsert.Append("@VALOR,")
        sqlInsert.Append("@DESCUENTO,")
        sqlInsert.Append("@CODIGORETENCION,")
        sqlInsert.Append("@RETEFUENTE,")
        sqlInsert.Append("@ANTICIPOIVA,")
        sqlInsert.Append("@IVA,")
        sqlInsert.Append("@BODEGA,")
        sqlInsert.Append("@ESPERA,")
        sqlInsert.Append("@IMPRESO,")
        sqlInsert.Append("@RETENCIONICA,")
        sqlInsert.Append("@FECHACREACION,")
        sqlInsert.Append("@CLAVEUSUARIO,")
        sqlInsert.Append("@TRASLADO_GM,")
        sqlInsert.Append("@PEDIDO,")
        sqlInsert.Append("@ORDENCOMPRA,")
        sqlInsert.Append("@ICOTERM,")
        sqlInsert.Append("@PUERTOEMBARQUE,")
        sqlInsert.Append("@PUERTOLLEGADA,")
        sqlInsert.Append("@OBSERVACIONES,")
        sqlInsert.Append("@OBSERVACIOND,")
        sqlInsert.Append("@OBSERVACIONT,")
        sqlInsert.Append("@OBSERVACIONC,")
        sqlInsert.Append("@OBSERVACION,")
        sqlInsert.Append("@PESONETO,")
        sqlInsert.Append("@PESOBRUTO,")
        sqlInsert.Append("@TOTALBULTOS,")
        sqlInsert.Append("@ORIGINARIA,")
        sqlInsert.Append("@PLAZO,")
        sqlInsert.Append("@TASACAMBIO,")
        sqlInsert.Append("@REMISION,")
        sqlInsert.Append("@ANTICIPO,")
        sqlInsert.Append("@CPAGO,")
        sqlInsert.Append("@DIRECCIONENTREGA,")
        sqlInsert.Append("@SERIALES,")
        sqlInsert.Append("@DOCUMENTO,")
        sqlInsert.Append("@NUM_DOC_ESPERA,")
        sqlInsert.Append("@ZONA,")
        sqlInsert.Append("@DOMICILIO,")
        sqlInsert.Append("@FORMAPAGO,")
        sqlInsert.Append("@PROPINA,")
        sqlInsert.Append("@DEVUELTO,")
        sqlInsert.Append("@RECIBIDO,")
        sqlInsert.Append("@VALORDOMICILIO,")
        sqlInsert.Append("@PROPINAEFECTIVO,")
        sqlInsert.Append("@MESA")
        sqlInsert.Append(") ")

        sqlQuery = sqlInsert.ToString()
        ' The connection is opened before the Using block is entered, so if Open fails nothing is
        ' left to dispose; once inside, End Using closes it even when the insert throws.
        Dim Conectar As New SqlClient.SqlConnection
        Conectar.ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ToString

        Conectar.Open()

        Using (Conectar)

            ' Comando was created at the top of the method and is disposed here together with its
            ' parameters.
            Using (Comando)

                With Comando

                    .Connection = Conectar
                    .CommandType = CommandType.Text
                    .CommandText = sqlQuery

                    ' No sizes are given, so the provider sizes each Char and VarChar parameter
                    ' from the value it receives.
                    .Parameters.Add("@NUMERO", SqlDbType.Char).Value = _Numero
                    .Parameters.Add("@MES", SqlDbType.VarChar).Value = _Mes
                    .Parameters.Add("@ANULADO", SqlDbType.Int).Value = _Anulado
                    .Parameters.Add("@FECHA", SqlDbType.DateTime).Value = _Fecha
                    .Parameters.Add("@NIT", SqlDbType.VarChar).Value = _Nit
                    .Parameters.Add("@VENCIMIENTO", SqlDbType.DateTime).Value = _Vencimiento
                    .Parameters.Add("@VENDEDOR", SqlDbType.VarChar).Value = _Vendedor
                    .Parameters.Add("@TERMINAL", SqlDbType.VarChar).Value = _Terminal
                    .Parameters.Add("@VALOR", SqlDbType.Decimal).Value = _Valor
                    .Parameters.Add("@DESCUENTO", SqlDbType.Decimal).Value = _Descuento
                    .Parameters.Add("@CODIGORETENCION", SqlDbType.VarChar).Value = _CodigoRetencion
                    .Parameters.Add("@RETEFUENTE", SqlDbType.Decimal).Value = _ReteFuente
                    .Parameters.Add("@ANTICIPOIVA", SqlDbType.Decimal).Value = _AnticipoIva
                    .Parameters.Add("@IVA", SqlDbType.Decimal).Value = _Iva
                    .Parameters.Add("@BODEGA", SqlDbType.VarChar).Value = _Bodega
                    .Parameters.Add("@ESPERA", SqlDbType.Int).Value = _Espera
                    .Parameters.Add("@IMPRESO", SqlDbType.Int).Value = _Impreso
                    .Parameters.Add("@RETENCIONICA", SqlDbType.Decimal).Value = _RetencionIca
                    .Parameters.Add("@FECHACREACION", SqlDbType.DateTime).Value = _FechaCreacion
                    .Parameters.Add("@CLAVEUSUARIO", SqlDbType.VarChar).Value = _ClaveUsuario
                    .Parameters.Add("@TRASLADO_GM", SqlDbType.Int).Value = _TrasladoGM
                    .Parameters.Add("@PEDIDO", SqlDbType.VarChar).Value = _Pedido
                    .Parameters.Add("@ORDENCOMPRA", SqlDbType.VarChar).Value = _OrdenCompra
                    .Parameters.Add("@ICOTERM", SqlDbType.VarChar).Value = _IcoTerm
                    .Parameters.Add("@PUERTOEMBARQUE", SqlDbType.VarChar).Value = _PuertoEmbarque
                    .Parameters.Add("@PUERTOLLEGADA", SqlDbType.VarChar).Value = _PuertoLlegada
                    .Parameters.Add("@OBSERVACIONES", SqlDbType.VarChar).Value = _Observaciones
                    .Parameters.Add("@OBSERVACIOND", SqlDbType.VarChar).Value = _ObservacionD
                    .Parameters.Add("@OBSERVACIONT", SqlDbType.VarChar).Value = _ObservacionT
                    .Parameters.Add("@OBSERVACIONC", SqlDbType.VarChar).Value = _ObservacionC
                    .Parameters.Add("@OBSERVACION", SqlDbType.VarChar).Value = _Observacion
                    .Parameters.Add("@PESONETO", SqlDbType.Decimal).Value = _PesoNeto
                    .Parameters.Add("@PESOBRUTO", SqlDbType.Decimal).Value = _PesoBruto
                    .Parameters.Add("@TOTALBULTOS", SqlDbType.Decimal).Value = _TotalBultos
                    .Parameters.Add("@ORIGINARIA", SqlDbType.Int).Value = _Originaria
                    .Parameters.Add("@PLAZO", SqlDbType.Decimal).Value = _Plazo
                    .Parameters.Add("@TASACAMBIO", SqlDbType.Decimal).Value = _TasaCambio
                    .Parameters.Add("@REMISION", SqlDbType.VarChar).Value = _Remision
                    .Parameters.Add("@ANTICIPO", SqlDbType.Decimal).Value = _Anticipo
                    .Parameters.Add("@CPAGO", SqlDbType.Int).Value = _CPago
                    .Parameters.Add("@DIRECCIONENTREGA", SqlDbType.VarChar).Value = _DireccionEntrega
                    .Parameters.Add("@SERIALES", SqlDbType.Int).Value = _Seriales
                    .Parameters.Add("@DOCUMENTO", SqlDbType.VarChar).Value = _Documento
                    .Parameters.Add("@NUM_DOC_ESPERA", SqlDbType.VarChar).Value = _NumeroDocumentoEspera
                    .Parameters.Add("@ZONA", SqlDbType.VarChar).Value = _Zona
                    .Parameters.Add("@DOMICILIO", SqlDbType.VarChar).Value = _Domicilio
                    .Parameters.Add("@FORMAPAGO", SqlDbType.VarChar).Value = _FormaPago
                    .Parameters.Add("@PROPINA", SqlDbType.Decimal).Value = _Propina
                    .Parameters.Add("@DEVUELTO", SqlDbType.Decimal).Value = _Devuelta
                    .Parameters.Add("@RECIBIDO", SqlDbType.Decimal).Value = _Recibido
                    .Parameters.Add("@VALORDOMICILIO", SqlDbType.Decimal).Value = _ValorDomicilio
                    .Parameters.Add("@PROPINAEFECTIVO", SqlDbType.Int).Value = _PropinaEfectivo
                    .Parameters.Add("@MESA", SqlDbType.VarChar).Value = _Mesa

                    ' The affected-row count is discarded; failures such as a duplicate key or a
                    ' column that rejects a value surface as exceptions to the caller, and both
                    ' Using blocks still release the command and connection.
                    .ExecuteNonQuery()

                End With

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Loads the row with the given number and overwrites every column except NUMERO with this
    ''' object's fields, then saves. Because all columns are replaced, the object should first be
    ''' filled by CargarEncabezado; a fresh object would write its default values over the stored
    ''' invoice.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Entidad As New CapaDatos.TBLFACTURASR
        With Entidad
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
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Voids rather than deletes: the header row stays in the table with ANULADO set to 1, and only
    ''' that row is touched.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim banco As New Transacciones
        Dim Encabezado As New CapaDatos.TBLFACTURASR
        Dim Detalles As New CapaDatos.TBLDETALLESFACTURAS
        Dim Movimientos As New CapaDatos.TBLMOVIMIENTOS
        With Encabezado
            .LoadByPrimaryKey(Referencia)
            .ANULADO = 1
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' True when the key lookup loads at least one row; ValidarExistencia of a stored number
    ''' returns True, of any other returns False. It checks TBLFACTURASR, not the TBLFACTURAS table
    ''' used by the T methods.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Entidad As New CapaDatos.TBLFACTURASR
        With Entidad
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Loads the whole table sorted by NUMERO descending and returns DefaultView.ToTable, a new
    ''' DataTable detached from the entity.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Entidad As New CapaDatos.TBLFACTURASR
        With Entidad
            .Query.AddOrderBy("NUMERO", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Substring search: the number is wrapped in % on both sides for a LIKE match, so "12" matches
    ''' "12", "112" and "1205". An empty or Nothing argument becomes "%%" and matches every non-null
    ''' NUMERO; % or _ typed by the user act as wildcards.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Entidad As New CapaDatos.TBLFACTURASR
        With Entidad
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            .Where.NUMERO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NUMERO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Fills this object's fields from TBLFACTURAS, the table InsertarEncabezadoT writes, rather
    ''' than through the TBLFACTURASR entity. Nothing is returned, so a caller cannot tell from the
    ''' method itself whether a row was found.
    ''' </summary>
    Public Sub CargarEncabezadoT(ByVal Numero As String)
        Dim Cnn As String = System.Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ToString
        Using Conexion As New SqlClient.SqlConnection(Cnn)

            Conexion.Open()
            Using Comando As New SqlClient.SqlCommand("Select * From  TBLFACTURAS  WHERE NUMERO=@NUMERO", Conexion)
                ' AddWithValue with a Nothing value would leave the parameter unsupplied and the
                ' query would fail, so Nothing is turned into an empty string, which simply
                ' matches no row.
                Comando.Parameters.AddWithValue("@NUMERO", If(Numero, String.Empty))
                Using reader = Comando.ExecuteReader()

                    ' With no matching row every field keeps whatever it held before; if several
                    ' rows matched, each is read in turn and the last one read wins.
                    If reader.HasRows Then
                        While reader.Read()
                            ' Each column is read by name and converted implicitly from Object
                            ' into the field's type; if a conversion fails the exception stops the
                            ' loop with the fields above it already overwritten and the rest still
                            ' holding old values.
                            _Mes = reader("MES")
                            _Anulado = reader("ANULADO")
                            _Numero = reader("NUMERO")
                            _Fecha = reader("FECHA")
                            _Nit = reader("NIT")
                            _Vencimiento = reader("VENCIMIENTO")
                            _Vendedor = reader("VENDEDOR")
                            _Terminal = reader("TERMINAL")
                            _Valor = reader("VALOR")
                            _Descuento = reader("DESCUENTO")
                            _CodigoRetencion = reader("CODIGORETENCION")
                            _ReteFuente = reader("RETEFUENTE")
                            _AnticipoIva = reader("ANTICIPOIVA")
                            _Iva = reader("IVA")
                            _Bodega = reader("BODEGA")
                            _Espera = reader("ESPERA")
                            _Impreso = reader("IMPRESO")
                            _RetencionIca = reader("RETENCIONICA")
                            _FechaCreacion = reader("FECHACREACION")
                            _ClaveUsuario = reader("CLAVEUSUARIO")
                            _TrasladoGM = reader("TRASLADO_GM")
                            _Pedido = reader("PEDIDO")
                            _OrdenCompra = reader("ORDENCOMPRA")
                            _IcoTerm = reader("ICOTERM")
                            _PuertoEmbarque = reader("PUERTOEMBARQUE")
                            _PuertoLlegada = reader("PUERTOLLEGADA")
                            _Observaciones = reader("OBSERVACIONES")
                            _ObservacionD = reader("OBSERVACIOND")
                            _ObservacionT = reader("OBSERVACIONT")
                            _ObservacionC = reader("OBSERVACIONC")
                            _Observacion = reader("OBSERVACION")
                            _PesoNeto = reader("PESONETO")
                            _PesoBruto = reader("PESOBRUTO")
                            _TotalBultos = reader("TOTALBULTOS")
                            _Originaria = reader("ORIGINARIA")
                            _Plazo = reader("PLAZO")
                            _TasaCambio = reader("TASACAMBIO")
                            _Remision = reader("REMISION")
                            _Anticipo = reader("ANTICIPO")
                            _CPago = reader("CPAGO")
                            _DireccionEntrega = reader("DIRECCIONENTREGA")
                            _Seriales = reader("SERIALES")
                            _Documento = reader("DOCUMENTO")
                            _NumeroDocumentoEspera = reader("NUM_DOC_ESPERA")
                            _Zona = reader("ZONA")
                            _Domicilio = reader("DOMICILIO")
                            _FormaPago = reader("FORMAPAGO")
                            _Propina = reader("PROPINA")
                            _Devuelta = reader("DEVUELTO")
                            _Recibido = reader("RECIBIDO")
                            _ValorDomicilio = reader("VALORDOMICILIO")
                            _PropinaEfectivo = reader("PROPINAEFECTIVO")
                            _Mesa = reader("MESA")
                            _Numero = reader("NUMERO")

                        End While
                    End If

                End Using
            End Using

            Conexion.Close()

        End Using

    End Sub

    ''' <summary>
    ''' Entity counterpart of CargarEncabezadoT: loads by key and copies every column into the
    ''' fields, NUMERO included, so a following ModificarEncabezado with the same number writes back
    ''' exactly the loaded values plus any property changes.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Entidad As New CapaDatos.TBLFACTURASR
        With Entidad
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
    ''' Forwards to UltimoFacturaInsertada on the TBLFACTURAS entity and returns its result
    ''' unchanged.
    ''' </summary>
    Public Function UltimaInsertada() As Integer
        Dim Entidad As New CapaDatos.TBLFACTURAS
        Return Entidad.UltimoFacturaInsertada()
    End Function

    ''' <summary>
    ''' Passes the caller's SQL text and table name unchanged to CargarDataTableGenerico on the
    ''' TBLFACTURAS entity and returns whatever table it builds.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim Entidad As New CapaDatos.TBLFACTURAS
        Return Entidad.CargarDataTableGenerico(Sql, NombreTabla)
    End Function

    ''' <summary>
    ''' Forwards the table name to the entity's NombreColumnasGenerico and returns its result.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim Entidad As New CapaDatos.TBLFACTURAS
        Return Entidad.NombreColumnasGenerico(NombreTabla)
    End Function

    ''' <summary>
    ''' Builds one receivables row for each invoice in TBLFACTURASR, each entered as a fresh charge
    ''' in the invoice's own month. It reads only the entity, never this object's fields, and
    ''' running it again calls InsertarEncabezado once more for every invoice.
    ''' </summary>
    Public Sub OrganizarCartera()
        Dim Entidad As New CapaDatos.TBLFACTURASR
        Dim CtasXCobrar As New CuentasxCobrar

        'Traigo todas las facturas
        Entidad.LoadAll()
        If Entidad.RowCount = 0 Then Exit Sub

        ' The body runs once before the first MoveNext test, so it is entered only when the
        ' invoice table holds a row.
        Do

            ' A single CuentasxCobrar object is reused for all rows, so every property it writes
            ' is reassigned here on each pass; one left out would carry the previous invoice's
            ' value into the next row.
            CtasXCobrar.Numero = Entidad.NUMERO
            ' Zona is fixed at "001" and CuentaContable at "0" for every row, whatever zone the
            ' invoice itself holds.
            CtasXCobrar.Zona = "001"
            CtasXCobrar.Mes = Entidad.MES
            ' Every row keeps the invoice's ANULADO, so a voided invoice stays voided.
            CtasXCobrar.Anulado = Entidad.ANULADO
            CtasXCobrar.Nit = Entidad.NIT
            CtasXCobrar.Fecha = Entidad.FECHA
            CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
            CtasXCobrar.Vendedor = Entidad.VENDEDOR
            CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
            ' SaldoInicial 0 marks a fresh charge whose amount sits in Valor; carried rows use 1
            ' with the amount in SaldoInicioMes, and CerrarMesCorrectamente relies on that flag to
            ' decide which column to read.
            CtasXCobrar.SaldoInicioMes = 0
            CtasXCobrar.Creditos = 0
            CtasXCobrar.Debitos = 0
            CtasXCobrar.SaldoInicial = 0
            CtasXCobrar.TasaCambio = 0
            CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
            CtasXCobrar.CuentaContable = "0"
            CtasXCobrar.InsertarEncabezado()

        Loop While Entidad.MoveNext

    End Sub

    ''' <summary>
    ''' Scans all invoices and handles only two fixed MES values: invoices of the first become
    ''' carried opening balances in the second month, invoices of the second become fresh charges,
    ''' and every other month is skipped. Anulado is forced False on each row written.
    ''' </summary>
    Public Sub OrganizarCarteraMayo()
        Dim Entidad As New CapaDatos.TBLFACTURASR
        Dim CtasXCobrar As New CuentasxCobrar

        'Traigo todas las facturas
        Entidad.LoadAll()

        Do
            ' Carried row: Valor 0, the full VALOR + IVA as SaldoInicioMes and SaldoInicial 1.
            ' VALOR 1000 with IVA 190 opens the new month at 1190.
            If Entidad.MES = "201104" Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = "201105"
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = 0
                CtasXCobrar.SaldoInicioMes = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 1
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            ElseIf Entidad.MES = "201105" Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = Entidad.MES
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.SaldoInicioMes = 0
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 0
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            End If
        Loop While Entidad.MoveNext

    End Sub

    ''' <summary>
    ''' Same pattern as OrganizarCarteraMayo moved on by one month; an invoice in the shared middle
    ''' month is entered by OrganizarCarteraMayo as a charge in its own month and by this method as
    ''' an opening balance in the following one.
    ''' </summary>
    Public Sub OrganizarCarteraJ()
        Dim Entidad As New CapaDatos.TBLFACTURASR
        Dim CtasXCobrar As New CuentasxCobrar

        'Traigo todas las facturas
        Entidad.LoadAll()

        Do
            If Entidad.MES = "201105" Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = "201106"
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = 0
                CtasXCobrar.SaldoInicioMes = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 1
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            ElseIf Entidad.MES = "201106" Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = Entidad.MES
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.SaldoInicioMes = 0
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 0
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            End If
        Loop While Entidad.MoveNext

    End Sub

    ''' <summary>
    ''' Carries every unpaid receivable of one fixed month into the next fixed month inside a
    ''' transaction started through Transacciones. Rows of that month get a follow-on row with the
    ''' remaining balance as SaldoInicioMes, SaldoInicial 1 and CuentaContable "130505"; fully paid
    ''' rows get nothing.
    ''' </summary>
    Public Sub CerrarMesCorrectamente()
        Dim Cartera As New CuentasxCobrar
        Dim Entidad As New CapaDatos.TBLCUENTASXCOBRAR
        Dim TrsInicial As New Transacciones

        ' Started before Try, so a failure in Iniciar itself is not caught and no Cancelar runs.
        TrsInicial.Iniciar()

        Try

            Entidad.LoadAll()

            Do
                ' Rows of any other month are passed over untouched.
                If Entidad.Mes = "201111" Then
                    ' SaldoInicial 1 marks a row that was itself carried forward, so its balance
                    ' is Saldo_ini_mes; otherwise it is a fresh charge whose amount is Valor.
                    If Entidad.Saldo_inicial = 1 Then
                        ' Equal means fully paid: Saldo_ini_mes 500 with Creditos 500 writes no
                        ' row. Only Creditos reduce the balance; Debitos are not part of the
                        ' arithmetic, and Creditos 600 against 500 would carry -100.
                        If Entidad.Saldo_ini_mes = Entidad.Creditos Then
                        Else
                            Cartera.Numero = Entidad.Numero
                            Cartera.Zona = Entidad.Zona
                            Cartera.Mes = "201112"
                            Cartera.Anulado = False
                            Cartera.Nit = Entidad.Nit
                            Cartera.Fecha = Entidad.Fecha
                            Cartera.Vencimiento = Entidad.Vencimiento
                            Cartera.Vendedor = Entidad.Vendedor
                            Cartera.Valor = 0
                            ' The next month opens with Saldo_ini_mes less Creditos. With
                            ' Saldo_ini_mes 500 and Creditos 200, the new row opens at 300.
                            Cartera.SaldoInicioMes = Entidad.Saldo_ini_mes - Entidad.Creditos
                            Cartera.Creditos = 0
                            Cartera.Debitos = 0
                            Cartera.SaldoInicial = 1
                            Cartera.TasaCambio = 0
                            Cartera.FechaCreacion = Entidad.FECHACREACION
                            Cartera.CuentaContable = "130505"
                            Cartera.InsertarEncabezado()
                        End If
                    Else
                        ' Fresh charge: Valor 800 with Creditos 800 writes no row; any other
                        ' difference is carried into the next month.
                        If Entidad.Valor = Entidad.Creditos Then

                        Else
                            Cartera.Numero = Entidad.Numero
                            Cartera.Zona = Entidad.Zona
                            Cartera.Mes = "201112"
                            Cartera.Anulado = False
                            Cartera.Nit = Entidad.Nit
                            Cartera.Fecha = Entidad.Fecha
                            Cartera.Vencimiento = Entidad.Vencimiento
                            Cartera.Vendedor = Entidad.Vendedor
                            Cartera.Valor = 0
                            ' As above, Valor less Creditos is carried. With Valor 800 and
                            ' Creditos 300, the next month opens at 500.
                            Cartera.SaldoInicioMes = Entidad.Valor - Entidad.Creditos
                            Cartera.Creditos = 0
                            Cartera.Debitos = 0
                            Cartera.SaldoInicial = 1
                            Cartera.TasaCambio = 0
                            Cartera.FechaCreacion = Entidad.FECHACREACION
                            Cartera.CuentaContable = "130505"
                            Cartera.InsertarEncabezado()
                        End If
                    End If

                End If

            Loop While Entidad.MoveNext

            ' Confirmed only after the whole table has been walked, so the message appears once,
            ' at the end.
            TrsInicial.Confirmar()
            MsgBox("Mes cerrrado correctamente")


        Catch ex As Exception
            ' The transaction is cancelled and the exception text is shown to the user instead of
            ' being rethrown, so the caller cannot tell a failed close from a completed one.
            TrsInicial.Cancelar()
            MsgBox(ex.ToString)
        End Try


    End Sub


    ''' <summary>
    ''' Adds fresh-charge receivables rows only for invoices whose NUMERO compares equal to 46, 47
    ''' or 48, each in its own month; all others are skipped. The three branches assign identical
    ''' values and differ only in the number tested.
    ''' </summary>
    Public Sub OrganizarCartera464748()
        Dim Entidad As New CapaDatos.TBLFACTURASR
        Dim CtasXCobrar As New CuentasxCobrar

        'Traigo todas las facturas
        Entidad.LoadAll()

        Do
            If Entidad.NUMERO = 46 Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = Entidad.MES
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.SaldoInicioMes = 0
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 0
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            ElseIf Entidad.NUMERO = 47 Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = Entidad.MES
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.SaldoInicioMes = 0
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 0
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            ElseIf Entidad.NUMERO = 48 Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = Entidad.MES
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.SaldoInicioMes = 0
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 0
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            End If
        Loop While Entidad.MoveNext

    End Sub

    ''' <summary>
    ''' Puts every invoice into one fixed month: invoices already of that month become fresh charges
    ''' at VALOR + IVA, and all others become opening balances carried into it. Anulado is forced
    ''' False on each row written.
    ''' </summary>
    Public Sub OrganizarCarteraJulio()
        Dim Entidad As New CapaDatos.TBLFACTURASR
        Dim CtasXCobrar As New CuentasxCobrar

        'Traigo todas las facturas
        Entidad.LoadAll()

        Do
            If Entidad.MES = "201107" Then
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = Entidad.MES
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.SaldoInicioMes = 0
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 0
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            Else
                CtasXCobrar.Numero = Entidad.NUMERO
                CtasXCobrar.Zona = "001"
                CtasXCobrar.Mes = "201107"
                CtasXCobrar.Anulado = False
                CtasXCobrar.Nit = Entidad.NIT
                CtasXCobrar.Fecha = Entidad.FECHA
                CtasXCobrar.Vencimiento = Entidad.VENCIMIENTO
                CtasXCobrar.Vendedor = Entidad.VENDEDOR
                CtasXCobrar.Valor = 0
                CtasXCobrar.SaldoInicioMes = Entidad.VALOR + Entidad.IVA
                CtasXCobrar.Creditos = 0
                CtasXCobrar.Debitos = 0
                CtasXCobrar.SaldoInicial = 1
                CtasXCobrar.TasaCambio = 0
                CtasXCobrar.FechaCreacion = Entidad.FECHACREACION
                CtasXCobrar.CuentaContable = "0"
                CtasXCobrar.InsertarEncabezado()
            End If
        Loop While Entidad.MoveNext

    End Sub


End Class
