' Keeps one monthly production-inventory row, keyed by warehouse, month, cost centre, reference,
' lot and roll, and copies it between its fields and TBLMOVIMIENTOSPRODUCCION through the
' CapaDatos entity. ValidarExistencia looks the key up and, when the row is found, fills every
' field from it. Insertar adds a new row from the fields, and Modificar rewrites an existing one.
' Insertar takes the six key values from the fields, while Modificar and ValidarExistencia take
' them as arguments. TotalSalidasEspeciales works apart from the fields: it opens its own SQL
' connection and sums special-output quantities.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Configuration
Public Class MovimientosProduccion

#Region "Atributos"
    Private _Bodega As String
    Private _Mes As String
    Private _Ccostos As String
    Private _Referencia As String
    ''' <summary>
    ''' The quantity and value fields are stored as given. No method of this class computes balances
    ''' or costs from them.
    ''' </summary>
    Private _SaldoInicial As Decimal
    Private _CostoInicial As Decimal
    Private _Ventas As Decimal
    Private _Compras As Decimal
    Private _EntradasEspeciales As Decimal
    Private _SalidasEspeciales As Decimal
    Private _ValorVentas As Decimal
    Private _ValorCompras As Decimal
    Private _CostoPonderadoFinal As Decimal
    ''' <summary>
    ''' Kept as text because it is copied to and from the PROVEEDORULTIMACOMPRA column in that form.
    ''' The public property converts it to and from Decimal.
    ''' </summary>
    Private _ProveedorUltimaCompra As String
    Private _FechaUltimaCompra As Date
    Private _ValorUltimaCompra As Decimal
    Private _ReservasCliente As Decimal
    Private _CostoInicialAjustado As Decimal 'El costo inicial pero incluyendo las salidas y entradas especiales
    Private _CostoPonderadoFinalAjustado As Decimal 'El costo final pero incluyendo las salidas y entradas especiales
    Private _CostoInicialAjustadoMes As Decimal 'El costo inicial mas el valor de compras del mes
    Private _ReservasInicial As Decimal
    Private _Lote As String
    Private _Rollo As Integer
#End Region

    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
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
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property
    Public Property SaldoInicial() As Decimal
        Get
            Return _SaldoInicial
        End Get
        Set(ByVal Value As Decimal)
            _SaldoInicial = Value
        End Set
    End Property
    Public Property CostoInicial() As Decimal
        Get
            Return _CostoInicial
        End Get
        Set(ByVal Value As Decimal)
            _CostoInicial = Value
        End Set
    End Property
    Public Property Ventas() As Decimal
        Get
            Return _Ventas
        End Get
        Set(ByVal Value As Decimal)
            _Ventas = Value
        End Set
    End Property
    Public Property Compras() As Decimal
        Get
            Return _Compras
        End Get
        Set(ByVal Value As Decimal)
            _Compras = Value
        End Set
    End Property
    Public Property EntradasEspeciales() As Decimal
        Get
            Return _EntradasEspeciales
        End Get
        Set(ByVal Value As Decimal)
            _EntradasEspeciales = Value
        End Set
    End Property
    Public Property SalidasEspeciales() As Decimal
        Get
            Return _SalidasEspeciales
        End Get
        Set(ByVal Value As Decimal)
            _SalidasEspeciales = Value
        End Set
    End Property
    Public Property ValorVentas() As Decimal
        Get
            Return _ValorVentas
        End Get
        Set(ByVal Value As Decimal)
            _ValorVentas = Value
        End Set
    End Property
    Public Property ValorCompras() As Decimal
        Get
            Return _ValorCompras
        End Get
        Set(ByVal Value As Decimal)
            _ValorCompras = Value
        End Set
    End Property
    Public Property CostoPonderadoFinal() As Decimal
        Get
            Return _CostoPonderadoFinal
        End Get
        Set(ByVal Value As Decimal)
            _CostoPonderadoFinal = Value
        End Set
    End Property
    ''' <summary>
    ''' Get applies CDec to the stored text, which throws InvalidCastException when that text is not
    ''' a number. Set stores CStr of the value; for example, 1234.5 becomes its text form under the
    ''' current culture.
    ''' </summary>
    Public Property ProveedorUltimaCompra() As Decimal
        Get
            Return CDec(_ProveedorUltimaCompra)
        End Get
        Set(ByVal Value As Decimal)
            _ProveedorUltimaCompra = CStr(Value)
        End Set
    End Property
    Public Property FechaUltimaCompra() As Date
        Get
            Return _FechaUltimaCompra
        End Get
        Set(ByVal Value As Date)
            _FechaUltimaCompra = Value
        End Set
    End Property
    Public Property ValorUltimaCompra() As Decimal
        Get
            Return _ValorUltimaCompra
        End Get
        Set(ByVal Value As Decimal)
            _ValorUltimaCompra = Value
        End Set
    End Property
    Public Property ReservasCliente() As Decimal
        Get
            Return _ReservasCliente
        End Get
        Set(ByVal Value As Decimal)
            _ReservasCliente = Value
        End Set
    End Property
    Public Property CostoInicialAjustado() As Decimal
        Get
            Return _CostoInicialAjustado
        End Get
        Set(ByVal Value As Decimal)
            _CostoInicialAjustado = Value
        End Set
    End Property
    Public Property CostoPonderadoFinalAjustado() As Decimal
        Get
            Return _CostoPonderadoFinalAjustado
        End Get
        Set(ByVal Value As Decimal)
            _CostoPonderadoFinalAjustado = Value
        End Set
    End Property
    Public Property CostoInicialAjustadoMes() As Decimal
        Get
            Return _CostoInicialAjustadoMes
        End Get
        Set(ByVal Value As Decimal)
            _CostoInicialAjustadoMes = Value
        End Set
    End Property
    Public Property ReservasInicial() As Decimal
        Get
            Return _ReservasInicial
        End Get
        Set(ByVal Value As Decimal)
            _ReservasInicial = Value
        End Set
    End Property
    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property
    Public Property Rollo() As Integer
        Get
            Return _Rollo
        End Get
        Set(ByVal Value As Integer)
            _Rollo = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes every field, key columns included, as a new row. The key comes from the Bodega, Mes,
    ''' Ccostos, Referencia, Lote and Rollo properties, so these must be set before the call.
    ''' </summary>
    Public Sub Insertar()
        Dim MovimientosProduccion As New CapaDatos.TBLMOVIMIENTOSPRODUCCION
        With MovimientosProduccion
            .AddNew()
            .BODEGA = _Bodega
            .MES = _Mes
            .CCOSTOS = _Ccostos
            .LOTE = _Lote
            .ROLLO = _Rollo
            .REFERENCIA = _Referencia
            .SALDOINICIAL = _SaldoInicial
            .COSTOINICIAL = _CostoInicial
            .VENTAS = _Ventas
            .COMPRAS = _Compras
            .ENTRADASESPECIALES = _EntradasEspeciales
            .SALIDASESPECIALES = _SalidasEspeciales
            .VALORVENTAS = _ValorVentas
            .VALORCOMPRAS = _ValorCompras
            .COSTOPONDERADOFINAL = _CostoPonderadoFinal
            .PROVEEDORULTIMACOMPRA = _ProveedorUltimaCompra
            .FECHAULTIMACOMPRA = _FechaUltimaCompra
            .VALORULTIMACOMPRA = _ValorUltimaCompra
            .RESERVASCLIENTE = _ReservasCliente
            .COSTOINICIALAJUSTADO = _CostoInicialAjustado
            .COSTOPONDERADOFINALAJUSTADO = _CostoPonderadoFinalAjustado
            .COSTOINICIALAJUSTADOMES = _CostoInicialAjustadoMes
            .RESERVASINICIAL = _ReservasInicial
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The row is found by the six arguments, not by the fields, and then each non-key value is
    ''' replaced from the fields.
    ''' </summary>
    Public Sub Modificar(ByVal Bodega As String, ByVal Mes As String, ByVal Ccostos As String, ByVal Referencia As String, ByVal Lote As String, ByVal Rollo As Integer)
        Dim MovimientosProduccion As New CapaDatos.TBLMOVIMIENTOSPRODUCCION
        With MovimientosProduccion
            .LoadByPrimaryKey(Bodega, Mes, Ccostos, Referencia, Lote, Rollo)
            .SALDOINICIAL = _SaldoInicial
            .COSTOINICIAL = _CostoInicial
            .VENTAS = _Ventas
            .COMPRAS = _Compras
            .ENTRADASESPECIALES = _EntradasEspeciales
            .SALIDASESPECIALES = _SalidasEspeciales
            .VALORVENTAS = _ValorVentas
            .VALORCOMPRAS = _ValorCompras
            .COSTOPONDERADOFINAL = _CostoPonderadoFinal
            .PROVEEDORULTIMACOMPRA = _ProveedorUltimaCompra
            .FECHAULTIMACOMPRA = _FechaUltimaCompra
            .VALORULTIMACOMPRA = _ValorUltimaCompra
            .RESERVASCLIENTE = _ReservasCliente
            .COSTOINICIALAJUSTADO = _CostoInicialAjustado
            .COSTOPONDERADOFINALAJUSTADO = _CostoPonderadoFinalAjustado
            .COSTOINICIALAJUSTADOMES = _CostoInicialAjustadoMes
            .RESERVASINICIAL = _ReservasInicial
            ' Unlike the other key columns, LOTE and ROLLO are overwritten here from the fields.
            ' If Lote or Rollo differ from the arguments, the saved row takes the field values.
            ' Bodega, Mes, Ccostos and Referencia stay as loaded.
            .LOTE = _Lote
            .ROLLO = _Rollo
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Returns True and copies the whole row into the fields when the key exists. On False the
    ''' fields are left exactly as they were, so values the caller set earlier are kept.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Bodega As String, ByVal Mes As String, ByVal Ccostos As String, ByVal Referencia As String, ByVal Lote As String, ByVal Rollo As Integer) As Boolean
        Dim MovimientosProduccion As New CapaDatos.TBLMOVIMIENTOSPRODUCCION
        With MovimientosProduccion
            .LoadByPrimaryKey(Bodega, Mes, Ccostos, Referencia, Lote, Rollo)
            ' RowCount shows whether LoadByPrimaryKey found the row. The field copy below runs
            ' only in that case.
            If .RowCount > 0 Then
                Me._Bodega = .BODEGA
                Me._Mes = .MES
                Me._Ccostos = .CCOSTOS
                Me._Referencia = .REFERENCIA
                Me._SaldoInicial = .SALDOINICIAL
                Me._CostoInicial = .COSTOINICIAL
                Me._Ventas = .VENTAS
                Me._Compras = .COMPRAS
                Me._EntradasEspeciales = .ENTRADASESPECIALES
                Me._SalidasEspeciales = .SALIDASESPECIALES
                Me._ValorVentas = .VALORVENTAS
                Me._ValorCompras = .VALORCOMPRAS
                Me._CostoPonderadoFinal = .COSTOPONDERADOFINAL
                ' The column is read straight into the text field, without going through the
                ' property's Decimal conversion.
                Me._ProveedorUltimaCompra = .PROVEEDORULTIMACOMPRA
                Me._FechaUltimaCompra = .FECHAULTIMACOMPRA
                Me._ValorUltimaCompra = .VALORULTIMACOMPRA
                Me._ReservasCliente = .RESERVASCLIENTE
                Me._CostoInicialAjustado = .COSTOINICIALAJUSTADO
                Me._CostoPonderadoFinalAjustado = .COSTOPONDERADOFINALAJUSTADO
                Me._CostoInicialAjustadoMes = .COSTOINICIALAJUSTADOMES
                Me._ReservasInicial = .RESERVASINICIAL
                Me._Lote = .LOTE
                Me._Rollo = .ROLLO
                Return True
            Else
                Return False
            End If
        End With
    End Function
    ''' <summary>
    ''' The three parameters have no declared type and are turned into text with Convert.ToString
    ''' before binding, so numbers and other objects are matched by their string form. The method
    ''' only reads from the database and changes no field of this object.
    ''' </summary>
    Public Function TotalSalidasEspeciales(ByVal Referencia, ByVal Bodega, ByVal Mes) As Decimal
        Dim Total As Decimal
        Dim Suma As Decimal
        Dim Cantidad As Object
        Dim connection As New SqlConnection
        ' The connection string comes from the MiConnectionString entry in the application
        ' configuration. If that entry is missing, the lookup returns Nothing and ToString throws.
        connection.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString
        connection.Open()
        Dim Consulta As String
        ' The MES, BODEGA and REFERENCIA filters sit in the INNER JOIN condition, which limits the
        ' rows the same way a WHERE clause would for an inner join. The values are bound as
        ' parameters, so quotes in them need no escaping.
        Consulta = " SELECT  SUM(TBLDETALLESSALIDASESPECIALES.CANTIDAD) AS CANTIDAD " _
                    & " FROM         TBLSALIDASESPECIALES INNER JOIN " _
                    & " TBLDETALLESSALIDASESPECIALES ON TBLSALIDASESPECIALES.NUMERO = TBLDETALLESSALIDASESPECIALES.NUMERO AND MES=@Mes" _
                    & " AND BODEGA=@Bodega" _
                    & " AND REFERENCIA=@Referencia"

        Dim Cmm As New SqlCommand(Consulta, connection)
        Cmm.Parameters.AddWithValue("@Mes", Convert.ToString(Mes))
        Cmm.Parameters.AddWithValue("@Bodega", Convert.ToString(Bodega))
        Cmm.Parameters.AddWithValue("@Referencia", Convert.ToString(Referencia))
        ' The Finally block disposes the command and closes the connection whether ExecuteScalar
        ' succeeds or throws.
        Try
            Cantidad = Cmm.ExecuteScalar
        Finally
            Cmm.Dispose()
            connection.Close()
        End Try
        ' SUM over no matching rows returns NULL, which arrives as DBNull and gives 0. Otherwise
        ' the sum is converted; for example, detail quantities of 3 and 4.5 give 7.5.
        If IsDBNull(Cantidad) Then
            Total = 0
        Else
            Suma = CType(Cantidad, Decimal)
            Total = Suma
        End If
        Return Total
    End Function
End Class
