' Holds one invoice header in private fields and moves it between those fields and the database by
' two routes. The methods ending in T build parameterized SQL by hand against a table the caller
' names, and each opens its own connection from the MiConnectionString setting. The other methods
' go through the dOOdads objects in CapaDatos, mostly TBLFACTURASTMP, and wrap writes in a
' Transacciones object that is confirmed after Save or cancelled on error. Callers fill the
' properties, or load them with CargarEncabezado or CargarEncabezadoT, before an insert or update,
' because every write sends the whole field set. The Organizar methods and CerrarMesCorrectamente
' walk loaded rows and write one CuentasxCobrar header per qualifying row.
Imports CapaDatos
Imports System.Text
Imports System.Data.SqlClient
Imports System.Configuration
Imports MyGeneration.dOOdads

Public Class FacturasT

#Region "Atributos"

    ''' <summary>
    ''' Key of the invoice. InsertarEncabezadoT and InsertarEncabezado write it to NUMERO, while the
    ''' update and delete methods take the key as an argument, so changing this field does not
    ''' change which row they touch. The load methods overwrite it with the stored value.
    ''' </summary>
    Private _Numero As String
    ''' <summary>
    ''' String fields start as Nothing. In the T write methods, SqlClient treats a parameter whose
    ''' Value is Nothing as not supplied and the command fails, so every string property needs a
    ''' non-Nothing value before InsertarEncabezadoT or ModificarEncabezadoT.
    ''' </summary>
    Private _Mes As String
    ''' <summary>
    ''' Kept as Boolean here but stored as an integer column. The dOOdads writes convert it with
    ''' CInt and the T writes bind it to an Int parameter; both load paths read any nonzero value
    ''' back as True.
    ''' </summary>
    Private _Anulado As Boolean
    ''' <summary>
    ''' Date fields start at Date's default value until set. That value lies before the range
    ''' SqlDbType.DateTime accepts, so _Fecha, _Vencimiento and _FechaCreacion need real dates
    ''' before any T write.
    ''' </summary>
    Private _Fecha As Date
    Private _Nit As String
    Private _Vencimiento As Date
    Private _Vendedor As String
    Private _Terminal As String
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _CodigoRetencion As String
    Private _ReteFuente As Decimal
    Private _AnticipoIva As Decimal
    Private _Iva As Decimal
    Private _Bodega As String
    Private _Espera As Integer
    Private _Impreso As Integer
    Private _RetencionIca As Decimal
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    ''' <summary>
    ''' Maps to the TRASLADO_GM column; the underscore in the column name is not in the field name,
    ''' so a search by column name will not find this field.
    ''' </summary>
    Private _TrasladoGM As Integer
    Private _Pedido As String
    Private _OrdenCompra As String
    Private _IcoTerm As String
    Private _PuertoEmbarque As String
    Private _PuertoLlegada As String
    Private _Observaciones As String
    Private _ObservacionD As String
    Private _ObservacionT As String
    Private _ObservacionC As String
    Private _Observacion As String
    Private _PesoNeto As Decimal
    Private _PesoBruto As Decimal
    Private _TotalBultos As Decimal
    Private _Originaria As Integer
    Private _Plazo As Decimal
    Private _TasaCambio As Decimal
    Private _Remision As String
    Private _Anticipo As Decimal
    Private _CPago As Integer
    Private _DireccionEntrega As String
    Private _Seriales As Integer
    Private _Documento As String
    ''' <summary>
    ''' Maps to the NUM_DOC_ESPERA column in every read and write path.
    ''' </summary>
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
    Private _FormaPago As String
    Private _Domicilio As String
    Private _Recibido As Decimal
    ''' <summary>
    ''' Stored in the DEVUELTO column in every read and write path, not in a column named after this
    ''' field.
    ''' </summary>
    Private _Devuelta As Decimal
    Private _Propina As Decimal
    Private _PropinaEfectivo As Integer
    Private _ValorDomicilio As Decimal
    Private _Mesa As String

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Methods below that take a parameter also called Numero see the parameter, not this property,
    ''' whenever they write Numero without a prefix. Only _Numero reaches the field there.
    ''' </summary>
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal value As String)
            _Mes = value
        End Set
    End Property

    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property

    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal value As Date)
            _Vencimiento = value
        End Set
    End Property

    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal value As String)
            _Vendedor = value
        End Set
    End Property

    Public Property Terminal() As String
        Get
            Return _Terminal
        End Get
        Set(ByVal value As String)
            _Terminal = value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property

    Public Property CodigoRetencion() As String
        Get
            Return _CodigoRetencion
        End Get
        Set(ByVal value As String)
            _CodigoRetencion = value
        End Set
    End Property

    Public Property ReteFuente() As Decimal
        Get
            Return _ReteFuente
        End Get
        Set(ByVal value As Decimal)
            _ReteFuente = value
        End Set
    End Property

    Public Property AnticipoIva() As Decimal
        Get
            Return _AnticipoIva
        End Get
        Set(ByVal value As Decimal)
            _AnticipoIva = value
        End Set
    End Property

    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal value As Decimal)
            _Iva = value
        End Set
    End Property

    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal value As String)
            _Bodega = value
        End Set
    End Property

    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal value As Integer)
            _Espera = value
        End Set
    End Property

    Public Property Impreso() As Integer
        Get
            Return _Impreso
        End Get
        Set(ByVal value As Integer)
            _Impreso = value
        End Set
    End Property

    Public Property RetencionIca() As Decimal
        Get
            Return _RetencionIca
        End Get
        Set(ByVal value As Decimal)
            _RetencionIca = value
        End Set
    End Property

    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As Date)
            _FechaCreacion = value
        End Set
    End Property

    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal value As String)
            _ClaveUsuario = value
        End Set
    End Property

    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal value As Integer)
            _TrasladoGM = value
        End Set
    End Property

    Public Property Pedido() As String
        Get
            Return _Pedido
        End Get
        Set(ByVal value As String)
            _Pedido = value
        End Set
    End Property

    Public Property OrdenCompra() As String
        Get
            Return _OrdenCompra
        End Get
        Set(ByVal value As String)
            _OrdenCompra = value
        End Set
    End Property

    Public Property IcoTerm() As String
        Get
            Return _IcoTerm
        End Get
        Set(ByVal value As String)
            _IcoTerm = value
        End Set
    End Property

    Public Property PuertoEmbarque() As String
        Get
            Return _PuertoEmbarque
        End Get
        Set(ByVal value As String)
            _PuertoEmbarque = value
        End Set
    End Property

    Public Property PuertoLlegada() As String
        Get
            Return _PuertoLlegada
        End Get
        Set(ByVal value As String)
            _PuertoLlegada = value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property

    Public Property ObservacionD() As String
        Get
            Return _ObservacionD
        End Get
        Set(ByVal value As String)
            _ObservacionD = value
        End Set
    End Property

    Public Property ObservacionT() As String
        Get
            Return _ObservacionT
        End Get
        Set(ByVal value As String)
            _ObservacionT = value
        End Set
    End Property

    Public Property ObservacionC() As String
        Get
            Return _ObservacionC
        End Get
        Set(ByVal value As String)
            _ObservacionC = value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Public Property PesoNeto() As Decimal
        Get
            Return _PesoNeto
        End Get
        Set(ByVal value As Decimal)
            _PesoNeto = value
        End Set
    End Property

    Public Property PesoBruto() As Decimal
        Get
            Return _PesoBruto
        End Get
        Set(ByVal value As Decimal)
            _PesoBruto = value
        End Set
    End Property

    Public Property TotalBultos() As Decimal
        Get
            Return _TotalBultos
        End Get
        Set(ByVal value As Decimal)
            _TotalBultos = value
        End Set
    End Property

    Public Property Originaria() As Integer
        Get
            Return _Originaria
        End Get
        Set(ByVal value As Integer)
            _Originaria = value
        End Set
    End Property

    Public Property Plazo() As Decimal
        Get
            Return _Plazo
        End Get
        Set(ByVal value As Decimal)
            _Plazo = value
        End Set
    End Property

    Public Property TasaCambio() As Decimal
        Get
            Return _TasaCambio
        End Get
        Set(ByVal value As Decimal)
            _TasaCambio = value
        End Set
    End Property

    Public Property Remision() As String
        Get
            Return _Remision
        End Get
        Set(ByVal value As String)
            _Remision = value
        End Set
    End Property

    Public Property Anticipo() As Decimal
        Get
            Return _Anticipo
        End Get
        Set(ByVal value As Decimal)
            _Anticipo = value
        End Set
    End Property

    Public Property CPago() As Integer
        Get
            Return _CPago
        End Get
        Set(ByVal value As Integer)
            _CPago = value
        End Set
    End Property

    Public Property DireccionEntrega() As String
        Get
            Return _DireccionEntrega
        End Get
        Set(ByVal value As String)
            _DireccionEntrega = value
        End Set
    End Property

    Public Property Seriales() As Integer
        Get
            Return _Seriales
        End Get
        Set(ByVal value As Integer)
            _Seriales = value
        End Set
    End Property

    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal value As String)
            _Documento = value
        End Set
    End Property

    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal value As String)
            _NumeroDocumentoEspera = value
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

    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal value As String)
            _FormaPago = value
        End Set
    End Property

    Public Property Domicilio() As String
        Get
            Return _Domicilio
        End Get
        Set(ByVal value As String)
            _Domicilio = value
        End Set
    End Property

    Public Property Recibido() As Decimal
        Get
            Return _Recibido
        End Get
        Set(ByVal value As Decimal)
            _Recibido = value
        End Set
    End Property

    Public Property Devuelta() As Decimal
        Get
            Return _Devuelta
        End Get
        Set(ByVal value As Decimal)
            _Devuelta = value
        End Set
    End Property

    Public Property Propina() As Decimal
        Get
            Return _Propina
        End Get
        Set(ByVal value As Decimal)
            _Propina = value
        End Set
    End Property

    Public Property PropinaEfectivo() As Integer
        Get
            Return _PropinaEfectivo
        End Get
        Set(ByVal value As Integer)
            _PropinaEfectivo = value
        End Set
    End Property

    Public Property ValorDomicilio() As Decimal
        Get
            Return _ValorDomicilio
        End Get
        Set(ByVal value As Decimal)
            _ValorDomicilio = value
        End Set
    End Property

    Public Property Mesa() As String
        Get
            Return _Mesa
        End Get
        Set(ByVal value As String)
            _Mesa = value
        End Set
    End Property


#End Region

#Region "Metodos con Tabla Temporl"

    ''' <summary>
    ''' Overwrites every column except NUMERO in the rows of NombreTabla whose NUMERO equals the
    ''' Numero argument, using the current field values. The table name is spliced into the
    ''' statement text while the values go in as parameters, so the named table must have every
    ''' column listed below. If no row matches, ExecuteNonQuery affects zero rows and no error is
    ''' raised.
    ''' </summary>
    Public Sub ModificarEncabezadoT(ByVal NombreTabla As String, ByVal Numero As String)
        '
        ' Modifica los datos de una factura en la BD
        ' 
        Dim cmd As New SqlCommand
        Dim strSQL As String
        Dim sql As New StringBuilder

        '
        ' Armar el UPDATE según los datos recibidos
        ' 

        sql.Append("UPDATE " & NombreTabla)
        ' The SET list and the parameter block below must name the same placeholders. SqlClient
        ' matches parameters by name, so their order does not matter, but a placeholder with no
        ' parameter makes the command fail.
        sql.Append(" SET  ")
        sql.Append("MES=@MES,")
        sql.Append("ANULADO=@ANULADO,")
        sql.Append("FECHA=@FECHA,")
        sql.Append("NIT=@NIT,")
        sql.Append("VENCIMIENTO=@VENCIMIENTO,")
        sql.Append("VENDEDOR=@VENDEDOR,")
        sql.Append("TERMINAL=@TERMINAL,")
        sql.Append("VALOR=@VALOR,")
        sql.Append("DESCUENTO=@DESCUENTO,")
        sql.Append("CODIGORETENCION=@CODIGORETENCION,")
        sql.Append("RETEFUENTE=@RETEFUENTE,")
        sql.Append("ANTICIPOIVA=@ANTICIPOIVA,")
        sql.Append("IVA=@IVA,")
        sql.Append("BODEGA=@BODEGA,")
        sql.Append("ESPERA=@ESPERA,")
        sql.Append("IMPRESO=@IMPRESO,")
        sql.Append("RETENCIONICA=@RETENCIONICA,")
        sql.Append("FECHACREACION=@FECHACREACION,")
        sql.Append("CLAVEUSUARIO=@CLAVEUSUARIO,")
        sql.Append("TRASLADO_GM=@TRASLADO_GM,")
        sql.Append("PEDIDO=@PEDIDO,")
        sql.Append("ORDENCOMPRA=@ORDENCOMPRA,")
        sql.Append("ICOTERM=@ICOTERM,")
        sql.Append("PUERTOEMBARQUE=@PUERTOEMBARQUE,")
        sql.Append("PUERTOLLEGADA=@PUERTOLLEGADA,")
        sql.Append("OBSERVACIONES=@OBSERVACIONES,")
        sql.Append("OBSERVACIOND=@OBSERVACIOND,")
        sql.Append("OBSERVACIONT=@OBSERVACIONT,")
        sql.Append("OBSERVACIONC=@OBSERVACIONC,")
        sql.Append("OBSERVACION=@OBSERVACION,")
        sql.Append("PESONETO=@PESONETO,")
        sql.Append("PESOBRUTO=@PESOBRUTO,")
        sql.Append("TOTALBULTOS=@TOTALBULTOS,")
        sql.Append("ORIGINARIA=@ORIGINARIA,")
        sql.Append("PLAZO=@PLAZO,")
        sql.Append("TASACAMBIO=@TASACAMBIO,")
        sql.Append("REMISION=@REMISION,")
        sql.Append("ANTICIPO=@ANTICIPO,")
        sql.Append("CPAGO=@CPAGO,")
        sql.Append("DIRECCIONENTREGA=@DIRECCIONENTREGA,")
        sql.Append("SERIALES=@SERIALES,")
        sql.Append("DOCUMENTO=@DOCUMENTO,")
        sql.Append("NUM_DOC_ESPERA=@NUM_DOC_ESPERA,")
        sql.Append("ZONA=@ZONA,")
        sql.Append("DOMICILIO=@DOMICILIO,")
        sql.Append("FORMAPAGO=@FORMAPAGO,")
        sql.Append("PROPINA=@PROPINA,")
        sql.Append("DEVUELTO=@DEVUELTO,")
        sql.Append("RECIBIDO=@RECIBIDO,")
        sql.Append("VALORDOMICILIO=@VALORDOMICILIO,")
        sql.Append("PROPINAEFECTIVO=@PROPINAEFECTIVO,")
        ' MESA is the last assignment and has no trailing comma. A column added after it needs the
        ' comma restored here, or the SET list runs straight into the WHERE clause and the
        ' statement will not parse.
        sql.Append("MESA=@MESA")

        sql.Append(" WHERE ")
        ' Every row with this NUMERO is updated, so if the table holds repeated numbers, all
        ' copies receive the same values.
        sql.Append("NUMERO=@NUMERO")

        strSQL = sql.ToString

        Dim cn As New SqlConnection
        '
        ' Conexión con la BD, necesita using System.Configuration
        '
        cn.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        cn.Open()

        Using cn
            Using cmd

                With cmd
                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = strSQL


                    ' ANULADO is declared as an Int parameter but its value is the Boolean field,
                    ' so SqlClient converts it. Espera, Impreso, TrasladoGM, Originaria, CPago,
                    ' Seriales and PropinaEfectivo are already Integer.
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

                    ' Numero here is the method's argument, which shadows the property of the same
                    ' name, so the WHERE key comes from the caller rather than from _Numero.
                    .Parameters.Add("@NUMERO", SqlDbType.Char).Value = Numero

                    ' The affected-row count that ExecuteNonQuery returns is discarded, so the
                    ' caller cannot tell a matched update from one that found no row.
                    .ExecuteNonQuery()

                End With

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Adds one row to NombreTabla built from every field, with _Numero as the key. The number is
    ''' not checked for existence first. ValidarExistenciaT is the matching check, and a duplicate
    ''' rejected by the table surfaces as a SqlException from ExecuteNonQuery.
    ''' </summary>
    Public Sub InsertarEncabezadoT(ByVal NombreTabla As String)

        Dim cmd As New SqlCommand
        Dim strSQL As String
        Dim sql As New StringBuilder

        sql.Append("INSERT INTO " & NombreTabla)

        ' The column list and the VALUES list must stay in the same order and length. Here
        ' position, not name, decides which value lands in which column, even though the
        ' parameters themselves are bound by name.
        sql.Append("( ")
        sql.Append("NUMERO,")
        sql.Append("MES,")
        sql.Append("ANULADO,")
        sql.Append("FECHA,")
        sql.Append("NIT,")
        sql.Append("VENCIMIENTO,")
        sql.Append("VENDEDOR,")
        sql.Append("TERMINAL,")
        sql.Append("VALOR,")
        sql.Append("DESCUENTO,")
        sql.Append("CODIGORETENCION,")
        sql.Append("RETEFUENTE,")
        sql.Append("ANTICIPOIVA,")
        sql.Append("IVA,")
        sql.Append("BODEGA,")
        sql.Append("ESPERA,")
        sql.Append("IMPRESO,")
        sql.Append("RETENCIONICA,")
        sql.Append("FECHACREACION,")
        sql.Append("CLAVEUSUARIO,")
        sql.Append("TRASLADO_GM,")
        sql.Append("PEDIDO,")
        sql.Append("ORDENCOMPRA,")
        sql.Append("ICOTERM,")
        sql.Append("PUERTOEMBARQUE,")
        sql.Append("PUERTOLLEGADA,")
        sql.Append("OBSERVACIONES,")
        sql.Append("OBSERVACIOND,")
        sql.Append("OBSERVACIONT,")
        sql.Append("OBSERVACIONC,")
        sql.Append("OBSERVACION,")
        sql.Append("PESONETO,")
        sql.Append("PESOBRUTO,")
        sql.Append("TOTALBULTOS,")
        sql.Append("ORIGINARIA,")
        sql.Append("PLAZO,")
        sql.Append("TASACAMBIO,")
        sql.Append("REMISION,")
        sql.Append("ANTICIPO,")
        sql.Append("CPAGO,")
        sql.Append("DIRECCIONENTREGA,")
        sql.Append("SERIALES,")
        sql.Append("DOCUMENTO,")
        sql.Append("NUM_DOC_ESPERA,")
        sql.Append("ZONA,")
        sql.Append("DOMICILIO,")
        sql.Append("FORMAPAGO,")
        sql.Append("PROPINA,")
        sql.Append("DEVUELTO,")
        sql.Append("RECIBIDO,")
        sql.Append("VALORDOMICILIO,")
        sql.Append("PROPINAEFECTIVO,")
        ' MESA closes the column list without a comma, just as @MESA closes the VALUES list; a new
        ' column goes in both lists at the same position.
        sql.Append("MESA")

        sql.Append(") ")

        sql.Append(" VALUES ")
        sql.Append("( ")

        sql.Append("@NUMERO,")
        sql.Append("@MES,")
        sql.Append("@ANULADO,")
        sql.Append("@FECHA,")
        sql.Append("@NIT,")
        sql.Append("@VENCIMIENTO,")
        sql.Append("@VENDEDOR,")
        sql.Append("@TERMINAL,")
        sql.Append("@VALOR,")
        sql.Append("@DESCUENTO,")
        sql.Append("@CODIGORETENCION,")
        sql.Append("@RETEFUENTE,")
        sql.Append("@ANTICIPOIVA,")
        sql.Append("@IVA,")
        sql.Append("@BODEGA,")
        sql.Append("@ESPERA,")
        sql.Append("@IMPRESO,")
        sql.Append("@RETENCIONICA,")
        sql.Append("@FECHACREACION,")
        sql.Append("@CLAVEUSUARIO,")
        sql.Append("@TRASLADO_GM,")
        sql.Append("@PEDIDO,")
        sql.Append("@ORDENCOMPRA,")
        sql.Append("@ICOTERM,")
        sql.Append("@PUERTOEMBARQUE,")
        sql.Append("@PUERTOLLEGADA,")
        sql.Append("@OBSERVACIONES,")
        sql.Append("@OBSERVACIOND,")
        sql.Append("@OBSERVACIONT,")
        sql.Append("@OBSERVACIONC,")
        sql.Append("@OBSERVACION,")
        sql.Append("@PESONETO,")
        sql.Append("@PESOBRUTO,")
        sql.Append("@TOTALBULTOS,")
        sql.Append("@ORIGINARIA,")
        sql.Append("@PLAZO,")
        sql.Append("@TASACAMBIO,")
        sql.Append("@REMISION,")
        sql.Append("@ANTICIPO,")
        sql.Append("@CPAGO,")
        sql.Append("@DIRECCIONENTREGA,")
        sql.Append("@SERIALES,")
        sql.Append("@DOCUMENTO,")
        sql.Append("@NUM_DOC_ESPERA,")
        sql.Append("@ZONA,")
        sql.Append("@DOMICILIO,")
        sql.Append("@FORMAPAGO,")
        sql.Append("@PROPINA,")
        sql.Append("@DEVUELTO,")
        sql.Append("@RECIBIDO,")
        sql.Append("@VALORDOMICILIO,")
        sql.Append("@PROPINAEFECTIVO,")
        sql.Append("@MESA")

        sql.Append(") ")

        strSQL = sql.ToString
        Dim cn As New SqlConnection
        '
        ' Conexión con la BD, necesita using System.Configuration
        '
        cn.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        cn.Open()

        Using cn
            Using cmd

                With cmd
                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = strSQL

                    ' The key comes from the _Numero field here, whereas ModificarEncabezadoT
                    ' takes it from an argument.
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


                    .ExecuteNonQuery()

                End With

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every row of NombreTabla whose numero equals the argument; no matching row is not an
    ''' error. The command is declared As Object, so the members used in the With block are resolved
    ''' at run time and a misspelt member compiles but fails when it is reached.
    ''' </summary>
    Public Sub EliminarT(ByVal NombreTabla As String, ByVal Numero As String)
        Dim cmd As Object = New SqlCommand
        Dim sql As New StringBuilder
        Dim strSQL As String
        Dim cn As New SqlConnection
        cn.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        cn.Open()


        sql.Append("Delete From " & NombreTabla & " where numero=@numero")

        strSQL = sql.ToString

        Using cn
            Using cmd
                With cmd

                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = strSQL
                    .Parameters.Add("@numero", SqlDbType.Char).Value = Numero
                    .ExecuteNonQuery()

                End With
            End Using
        End Using
    End Sub

#End Region

#Region "Metodos con Transaccion"

    ''' <summary>
    ''' Adds one TBLFACTURASTMP row through dOOdads instead of raw SQL. AddNew opens a blank row,
    ''' each column is copied from its field, and Save writes the row while the transaction started
    ''' by IniciarNoConfirmado is open. Confirmar runs only after Save returns, so a failing Save
    ''' never reaches it.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim tran As New Transacciones
        tran.IniciarNoConfirmado()

        Try
            Dim mo As New CapaDatos.TBLFACTURASTMP

            With mo
                ' AddNew must come before the assignments, because the column setters below write
                ' into the row it creates.
                .AddNew()

                .NUMERO = _Numero

                .MES = _Mes

                ' In Visual Basic, CInt(True) is -1, so this path stores an annulled invoice as
                ' -1. CargarEncabezado reads any nonzero value back as True, so the flag still
                ' round-trips.
                .ANULADO = CInt(_Anulado)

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
            tran.Confirmar()

        Catch ex As Exception
            ' The exception is rethrown after Cancelar, so the caller sees a failed insert as an
            ' error.
            tran.Cancelar()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same steps as ModificarEncabezado. It loads the row by the Numero argument,
    ''' overwrites every column except NUMERO from the fields and saves inside a transaction. The
    ''' assignments act on the row that LoadByPrimaryKey found, so Numero must name an existing
    ''' TBLFACTURASTMP row.
    ''' </summary>
    Public Sub ModificarEncabezadoConexion(ByVal Numero As String)

        Dim tran As New Transacciones
        tran.IniciarNoConfirmado()

        Try
            Dim mo As New CapaDatos.TBLFACTURASTMP

            With mo
                ' Only the key passed in selects the row and _Numero is not consulted, so fields
                ' loaded from one invoice can be saved over another number.
                .LoadByPrimaryKey(Numero)

                .MES = _Mes

                .ANULADO = CInt(_Anulado)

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
            tran.Confirmar()

        Catch ex As Exception
            ' As in InsertarEncabezado, the exception is rethrown after Cancelar, so a failed
            ' update reaches the caller.
            tran.Cancelar()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets the same columns as InsertarEncabezado except NUMERO. A column added to the insert also
    ''' has to be added here and in ModificarEncabezadoConexion, or updates will leave it unchanged.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim tran As New Transacciones
        tran.IniciarNoConfirmado()

        Try
            Dim mo As New CapaDatos.TBLFACTURASTMP

            With mo
                .LoadByPrimaryKey(Numero)

                .MES = _Mes

                .ANULADO = CInt(_Anulado)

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
            tran.Confirmar()

        Catch ex As Exception
            ' The exception is rethrown after Cancelar, so a failed update reaches the caller.
            tran.Cancelar()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the TBLFACTURASTMP header whose key is Referencia. LoadByPrimaryKey brings in at
    ''' most one row, DeleteAll marks what was loaded, and Save sends the delete inside the
    ''' transaction. Only the header table is changed by this method.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)

        Dim tran As New Transacciones
        tran.IniciarNoConfirmado()

        Try
            Dim mo As New CapaDatos.TBLFACTURASTMP
            Dim eli As New CapaDatos.TBLDETALLESFACTURAS
            Dim mov As New TBLMOVIMIENTOS

            With mo

                .LoadByPrimaryKey(Referencia)

                ''Borro Todo, Encabezado
                .DeleteAll()
                ' Save is the step that reaches the database; DeleteAll on its own only marks the
                ' loaded rows as deleted in memory.
                .Save()

            End With
            tran.Confirmar()

        Catch ex As Exception

            ' The exception is rethrown after Cancelar, so a failed delete reaches the caller.
            tran.Cancelar()
            Throw

        End Try


    End Sub

#End Region

#Region "Metodos de Validacion"

    ''' <summary>
    ''' Answers whether TBLFACTURASTMP has a row with this key by loading it and checking RowCount;
    ''' with a primary key lookup the count is 0 or 1. The loaded row is discarded, so
    ''' CargarEncabezado reads it again if the caller goes on to load it.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        '
        ' Verifica si ya existe una factura en la Base de Datos
        ' 

        Dim mo As New CapaDatos.TBLFACTURASTMP

        '
        ' Definir la fila que se va a leer, usando la llave primaria de la tabla
        '
        mo.LoadByPrimaryKey(Numero)

        '
        ' Si se encuentra la llave retorna "True"
        '
        If mo.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Answers the same question as ValidarExistencia for any table the caller names, using SELECT
    ''' COUNT instead of loading the row. COUNT(NUMERO) counts only non-null values, and any count
    ''' above zero returns True, so a table with repeated numbers also returns True.
    ''' </summary>
    Public Function ValidarExistenciaT(ByVal NombreTabla As String, ByVal Numero As String) As Boolean
        Dim cmd As Object = New SqlCommand
        Dim cn As New SqlConnection
        Dim strSQL As String = "SELECT COUNT(NUMERO)  FROM " & NombreTabla & " WHERE NUMERO=@NUMERO"
        ' Stays 0 unless ExecuteScalar succeeds, and COUNT always returns a number, so the check
        ' below needs no DBNull handling.
        Dim result As Integer = 0
        cmd = New SqlCommand
        cn.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        cn.Open()

        Using cn
            Using cmd

                With cmd
                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = strSQL
                    .Parameters.Add("@NUMERO", SqlDbType.Char).Value = Numero
                    ' ExecuteScalar returns the single count cell as Object; Convert.ToInt32 turns
                    ' it into the Integer the comparison below needs.
                    result = Convert.ToInt32(.ExecuteScalar())
                End With
            End Using
        End Using
        '
        ' Si se encuentra la llave retorna "True"
        '
        If result > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "Metodos de Listado"

    ''' <summary>
    ''' Returns every TBLFACTURASTMP row, highest NUMERO first. If NUMERO is a text column, the
    ''' order is by characters, so "9" sorts above "10".
    ''' </summary>
    Public Function ListarTodos() As DataTable
        '
        ' Crear una instancia del Objeto de Negocios
        '
        Dim TablaFacturas As New CapaDatos.TBLFACTURASTMP

        With TablaFacturas
            .Query.AddOrderBy("NUMERO", WhereParameter.Dir.DESC)

            ' Load runs the SELECT and fills the object's table. "AND" is the joiner for any Where
            ' conditions, and none are set here, so no rows are filtered out.
            .Query.Load("AND")

            ' DefaultView.ToTable returns a new DataTable copied from the view, so the caller can
            ' change it without touching the business object's own table.
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        '
        ' Crear una instancia del Objeto de Negocios
        '
        Dim TablaFacturas As New CapaDatos.TBLFACTURASTMP
        '
        ' Agrega al WHERE del query un filtro por el número
        '
        With TablaFacturas
            ' Wraps the search text in % on both sides, which turns LIKE into a substring match:
            ' "12" finds 12, 112 and 1203 alike. Any % or _ inside Numero keeps its wildcard
            ' meaning.
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            ' Without setting the operator to Like, the value, % signs included, would be compared
            ' with the default operator instead of as a pattern.
            .Where.NUMERO.Operator = WhereParameter.Operand.Like
            '
            ' Agrega el ORDER BY usando el campo NUMERO, en orden creciente
            '
            .Query.AddOrderBy("NUMERO", WhereParameter.Dir.ASC)
            '
            ' Ejecuta el SELECT usando las opciones que han sido seleccionadas
            ' en el objeto "Consulta" ( .Query )
            '
            .Query.Load("AND")
            '
            ' Retorna el DataTable para ser utilizado en la página
            '
            Return .DefaultView.ToTable()

        End With
    End Function

#End Region

#Region "Metodos CargueEncabezado"

    ''' <summary>
    ''' Fills the fields from the row of NombreTabla whose NUMERO is the argument. If no row
    ''' matches, HasRows is false and every field keeps its earlier value. If several rows match,
    ''' the loop runs for each and the last row read wins. The reader is declared As Object, so each
    ''' column is converted to its field's type at run time, and a NULL column, which arrives as
    ''' DBNull, fails that conversion and throws.
    ''' </summary>
    Public Sub CargarEncabezadoT(ByVal NombreTabla As String, ByVal Numero As String)
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        Using sqlConnection1 As New SqlClient.SqlConnection(connectionString)
            sqlConnection1.Open()
            Using command As SqlCommand = New SqlCommand("Select * From " & NombreTabla & " WHERE NUMERO=@NUMERO", sqlConnection1)
                command.Parameters.Add("@NUMERO", SqlDbType.Char).Value = Numero
                Using reader As Object = command.ExecuteReader()
                    If reader.HasRows Then
                        While reader.Read
                            _Mes = reader("MES")
                            ' ANULADO arrives as a number; converting it to the Boolean field
                            ' gives True for any nonzero value, matching the -1 that CInt writes
                            ' in InsertarEncabezado.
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
                        End While
                    End If
                End Using

            End Using
            sqlConnection1.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Loads the TBLFACTURASTMP row by key and copies every column into its field, the reverse of
    ''' InsertarEncabezado. There is no RowCount check before the column reads, so they expect the
    ''' key to have been found; ValidarExistencia answers that first.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        '
        ' Carga los datos de la factura, a partir de la llave primaria
        ' 
        Dim mo As New CapaDatos.TBLFACTURASTMP

        With mo

            .LoadByPrimaryKey(Numero)

            _Numero = .NUMERO

            _Mes = .MES

            ' CType to Boolean maps 0 to False and any other number to True.
            _Anulado = CType(.ANULADO, Boolean)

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

#End Region

#Region "Utilidades"

    ''' <summary>
    ''' Works against TBLFACTURAS, not the TBLFACTURASTMP table the rest of the class uses. The
    ''' returned number comes entirely from UltimoFacturaInsertada in that class.
    ''' </summary>
    Public Function UltimaInsertada() As Integer
        Dim mo As New CapaDatos.TBLFACTURAS
        Dim ultima As Integer = mo.UltimoFacturaInsertada()
        Return ultima
    End Function

    ''' <summary>
    ''' Passes Sql and NombreTabla straight to TBLFACTURAS.CargarDataTableGenerico and returns its
    ''' DataTable unchanged; this method adds no filtering or parameters of its own.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim mo As New CapaDatos.TBLFACTURAS
        Dim dt As DataTable = mo.CargarDataTableGenerico(Sql, NombreTabla)

        Return dt

    End Function

    ''' <summary>
    ''' Delegates to TBLFACTURAS.NombreColumnasGenerico for the named table and returns its result
    ''' as is.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim mo As New CapaDatos.TBLFACTURAS
        Dim dt As DataTable = mo.NombreColumnasGenerico(NombreTabla)
        Return dt
    End Function


#End Region

    ''' <summary>
    ''' Copies every TBLFACTURASTMP row into a CuentasxCobrar header with nothing carried over.
    ''' Valor is VALOR plus IVA, SaldoInicioMes, Creditos, Debitos and SaldoInicial are zero, and
    ''' Mes is the invoice's own. For VALOR 100000 and IVA 19000 the header gets Valor 119000. Zona
    ''' and CuentaContable are fixed literals whatever the invoice holds.
    ''' </summary>
    Public Sub OrganizarCartera()
        Dim facturas As New CapaDatos.TBLFACTURASTMP
        ' One CuentasxCobrar object is reused for every row. Each pass sets the same properties
        ' before InsertarEncabezado, so no value leaks from one invoice to the next as long as any
        ' property added later is also set on every pass.
        Dim cartera As New CapaNegocio.CuentasxCobrar

        facturas.LoadAll()
        ' The loop body runs before MoveNext is tested, so this early exit keeps it from reading
        ' the columns of an empty load.
        If facturas.RowCount = 0 Then Exit Sub
        Do
            cartera.Numero = facturas.NUMERO
            cartera.Zona = "001"
            cartera.Mes = facturas.MES
            ' Anulado is copied from the invoice, so a voided invoice stays marked as voided.
            cartera.Anulado = facturas.ANULADO
            cartera.Nit = facturas.NIT
            cartera.Fecha = facturas.FECHA
            cartera.Vencimiento = facturas.VENCIMIENTO
            cartera.Vendedor = facturas.VENDEDOR
            cartera.Valor = facturas.VALOR + facturas.IVA
            cartera.SaldoInicioMes = 0
            cartera.Creditos = 0
            cartera.Debitos = 0
            cartera.SaldoInicial = 0
            cartera.TasaCambio = 0
            cartera.FechaCreacion = facturas.FECHACREACION
            cartera.CuentaContable = "0"
            cartera.InsertarEncabezado()


        Loop While facturas.MoveNext

    End Sub
    ''' <summary>
    ''' Builds CuentasxCobrar headers under one Mes code from invoices of two codes and skips any
    ''' other code. Invoices from the earlier code are carried into the later one as opening
    ''' balances, with Valor 0, SaldoInicioMes = VALOR + IVA and SaldoInicial 1. Invoices already in
    ''' the later code go in as new charges, with Valor = VALOR + IVA, SaldoInicioMes 0 and
    ''' SaldoInicial 0. Anulado is always False here.
    ''' </summary>
    Public Sub OrganizarCarteraMayo()
        Dim facturas As New CapaDatos.TBLFACTURASTMP
        Dim cartera As New CapaNegocio.CuentasxCobrar

        facturas.LoadAll()
        ' No RowCount test comes before the Do, so the body reads the first row before MoveNext is
        ' checked and expects at least one loaded invoice.
        Do
            If facturas.MES = "201104" Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = "201105"
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = 0
                cartera.SaldoInicioMes = facturas.VALOR + facturas.IVA
                cartera.Creditos = 0
                cartera.Debitos = 0
                ' SaldoInicial 1 marks a carried balance. CerrarMesCorrectamente reads this flag
                ' to take Saldo_ini_mes rather than Valor as the amount still owed.
                cartera.SaldoInicial = 1
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()


            ElseIf facturas.MES = "201105" Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = facturas.MES
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                ' A new charge carries its whole amount in Valor. VALOR 200000 with IVA 38000
                ' gives Valor 238000 and SaldoInicioMes 0.
                cartera.Valor = facturas.VALOR + facturas.IVA
                cartera.SaldoInicioMes = 0
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 0
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()

            End If
        Loop While facturas.MoveNext

    End Sub

    ''' <summary>
    ''' Uses the same carry-forward scheme as OrganizarCarteraMayo, one Mes code later. Invoices of
    ''' the earlier code become carried opening balances under the later code, invoices of the later
    ''' code become new charges, and all other codes are skipped.
    ''' </summary>
    Public Sub OrganizarCarteraJ()
        Dim facturas As New CapaDatos.TBLFACTURASTMP
        Dim cartera As New CapaNegocio.CuentasxCobrar

        facturas.LoadAll()
        ' Like OrganizarCarteraMayo, the first row is read before MoveNext is checked, so at least
        ' one invoice must be loaded.
        Do
            If facturas.MES = "201105" Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = "201106"
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = 0
                cartera.SaldoInicioMes = facturas.VALOR + facturas.IVA
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 1
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()


            ElseIf facturas.MES = "201106" Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = facturas.MES
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = facturas.VALOR + facturas.IVA
                cartera.SaldoInicioMes = 0
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 0
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()

            End If
        Loop While facturas.MoveNext

    End Sub

    ''' <summary>
    ''' Closes one Mes code of TBLCUENTASXCOBRAR. For each row of that code that still owes
    ''' something, it writes a carried header under the next code with Valor 0 and SaldoInicial 1;
    ''' rows of other codes are read and ignored. Unlike the Organizar methods, it keeps the row's
    ''' own Zona. The whole pass runs in one transaction. On error the transaction is cancelled and
    ''' the text is shown in a message box rather than rethrown, so the caller cannot tell success
    ''' from failure.
    ''' </summary>
    Public Sub CerrarMesCorrectamente()

        Dim cuenta As New CapaNegocio.CuentasxCobrar
        Dim factura As New CapaDatos.TBLCUENTASXCOBRAR
        Dim tran As New Transacciones

        ' Starts with Iniciar rather than the IniciarNoConfirmado used elsewhere in this class.
        ' Confirmar comes only after every row has been visited, so either all carried headers are
        ' committed or none are.
        tran.Iniciar()

        Try
            factura.LoadAll()

            Do
                If factura.Mes = "201111" Then
                    ' Saldo_inicial 1 marks a row that was itself carried in, whose debt is
                    ' Saldo_ini_mes. Any other value marks a row that started in this month, whose
                    ' debt is Valor. This is the flag the Organizar methods set.
                    If factura.Saldo_inicial = 1 Then
                        ' A carried row whose credits equal its opening balance is settled and is
                        ' not carried again. For example, Saldo_ini_mes 500000 with Creditos
                        ' 500000 writes nothing. With Creditos 200000, a row for the next month is
                        ' written with SaldoInicioMes 300000, the opening balance less Creditos.
                        ' The test is strict equality, so Creditos 600000 also
                        ' counts as unsettled and is carried.
                        If factura.Saldo_ini_mes = factura.Creditos Then
                            ''No hace nada
                        Else
                            cuenta.Numero = factura.Numero
                            cuenta.Zona = factura.Zona
                            cuenta.Mes = "201112"
                            cuenta.Anulado = False
                            cuenta.Nit = factura.Nit
                            cuenta.Fecha = factura.Fecha
                            cuenta.Vencimiento = factura.Vencimiento
                            cuenta.Vendedor = factura.Vendedor
                            cuenta.Valor = 0
                            cuenta.SaldoInicioMes = factura.Saldo_ini_mes - factura.Creditos
                            cuenta.Creditos = 0
                            cuenta.Debitos = 0
                            cuenta.SaldoInicial = 1
                            cuenta.TasaCambio = 0
                            cuenta.FechaCreacion = factura.FECHACREACION
                            ' Both branches give carried rows this same fixed CuentaContable,
                            ' where the Organizar methods write "0".
                            cuenta.CuentaContable = "130505"
                            cuenta.InsertarEncabezado()
                        End If
                    Else
                        ' This is the same test for a row that started in this month. Valor 119000
                        ' with Creditos 119000 is skipped. Any other pair is carried with
                        ' SaldoInicioMes = Valor - Creditos.
                        If factura.Valor = factura.Creditos Then
                            ''No hace Nada
                        Else
                            cuenta.Numero = factura.Numero
                            cuenta.Zona = factura.Zona
                            cuenta.Mes = "201112"
                            cuenta.Anulado = False
                            cuenta.Nit = factura.Nit
                            cuenta.Fecha = factura.Fecha
                            cuenta.Vencimiento = factura.Vencimiento
                            cuenta.Vendedor = factura.Vendedor
                            cuenta.Valor = 0
                            cuenta.SaldoInicioMes = factura.Valor - factura.Creditos
                            cuenta.Creditos = 0
                            cuenta.Debitos = 0
                            cuenta.SaldoInicial = 1
                            cuenta.TasaCambio = 0
                            cuenta.FechaCreacion = factura.FECHACREACION
                            cuenta.CuentaContable = "130505"
                            cuenta.InsertarEncabezado()
                        End If
                    End If
                End If
            Loop While factura.MoveNext

            tran.Confirmar()
            ' The message appears only after Confirmar, so it shows only when every insert and the
            ' commit succeeded.
            MsgBox("Mes cerrrado correctamente")

        Catch ex As Exception
            tran.Cancelar()
            ' ex.ToString shows the exception type, message and stack trace. The exception goes no
            ' further than this message box.
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Writes new-charge headers, as OrganizarCartera does, for three fixed invoice numbers only,
    ''' and skips every other row. All three branches have the same body, and Anulado is forced to
    ''' False. Because NUMERO is compared with integer literals, Visual Basic compares numerically;
    ''' if NUMERO is text, a stored "046" also matches 46 and a non-numeric value throws
    ''' InvalidCastException.
    ''' </summary>
    Public Sub OrganizarCartera464748()
        Dim facturas As New CapaDatos.TBLFACTURASTMP
        Dim cartera As New CapaNegocio.CuentasxCobrar

        facturas.LoadAll()
        ' There is no early exit for an empty load, so at least one invoice must be present before
        ' the first pass reads its columns.
        Do
            If facturas.NUMERO = 46 Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = facturas.MES
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = facturas.VALOR + facturas.IVA
                cartera.SaldoInicioMes = 0
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 0
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()

            ElseIf facturas.NUMERO = 47 Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = facturas.MES
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = facturas.VALOR + facturas.IVA
                cartera.SaldoInicioMes = 0
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 0
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()
            ElseIf facturas.NUMERO = 48 Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = facturas.MES
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = facturas.VALOR + facturas.IVA
                cartera.SaldoInicioMes = 0
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 0
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()
            End If
        Loop While facturas.MoveNext

    End Sub

    ''' <summary>
    ''' Puts every TBLFACTURASTMP row under one Mes code and skips none. Invoices already in that
    ''' code become new charges with Valor = VALOR + IVA. Every other invoice becomes a carried
    ''' opening balance with Valor 0, SaldoInicioMes = VALOR + IVA and SaldoInicial 1. For example,
    ''' VALOR 50000 and IVA 9500 under another code give SaldoInicioMes 59500.
    ''' </summary>
    Public Sub OrganizarCarteraJulio()
        Dim facturas As New CapaDatos.TBLFACTURASTMP
        Dim cartera As New CapaNegocio.CuentasxCobrar

        facturas.LoadAll()
        Do
            If facturas.MES = "201107" Then
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = facturas.MES
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = facturas.VALOR + facturas.IVA
                cartera.SaldoInicioMes = 0
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 0
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()

            Else
                cartera.Numero = facturas.NUMERO
                cartera.Zona = "001"
                cartera.Mes = "201107"
                cartera.Anulado = False
                cartera.Nit = facturas.NIT
                cartera.Fecha = facturas.FECHA
                cartera.Vencimiento = facturas.VENCIMIENTO
                cartera.Vendedor = facturas.VENDEDOR
                cartera.Valor = 0
                cartera.SaldoInicioMes = facturas.VALOR + facturas.IVA
                cartera.Creditos = 0
                cartera.Debitos = 0
                cartera.SaldoInicial = 1
                cartera.TasaCambio = 0
                cartera.FechaCreacion = facturas.FECHACREACION
                cartera.CuentaContable = "0"
                cartera.InsertarEncabezado()

            End If
        Loop While facturas.MoveNext

    End Sub

End Class
