''' <summary>
''' The monthly stock ledger row (TBLMOVIMIENTOS) of one reference in one warehouse and cost
''' centre. Callers load it with ValidarExistencia, change one of its quantities and write it back
''' with Modificar, or create it with Insertar when it does not exist yet.
''' </summary>
Public Class Movimientos

#Region "Propiedades"

    Private _Bodega As String
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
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

    Private _Ccostos As String
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property

    Private _Referencia As String
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Private _SaldoInicial As Decimal
    Public Property SaldoInicial() As Decimal
        Get
            Return _SaldoInicial
        End Get
        Set(ByVal Value As Decimal)
            _SaldoInicial = Value
        End Set
    End Property

    Private _Compras As Decimal
    Public Property Compras() As Decimal
        Get
            Return _Compras
        End Get
        Set(ByVal Value As Decimal)
            _Compras = Value
        End Set
    End Property

    Private _Ventas As Decimal
    Public Property Ventas() As Decimal
        Get
            Return _Ventas
        End Get
        Set(ByVal Value As Decimal)
            _Ventas = Value
        End Set
    End Property

    Private _EntradasEspeciales As Decimal
    Public Property EntradasEspeciales() As Decimal
        Get
            Return _EntradasEspeciales
        End Get
        Set(ByVal Value As Decimal)
            _EntradasEspeciales = Value
        End Set
    End Property

    Private _SalidasEspeciales As Decimal
    Public Property SalidasEspeciales() As Decimal
        Get
            Return _SalidasEspeciales
        End Get
        Set(ByVal Value As Decimal)
            _SalidasEspeciales = Value
        End Set
    End Property

    Private _FechaUltimaCompra As Date
    Public Property FechaUltimaCompra() As Date
        Get
            Return _FechaUltimaCompra
        End Get
        Set(ByVal Value As Date)
            _FechaUltimaCompra = Value
        End Set
    End Property

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Writes a new row with the keys, the five quantities (0 where the caller set none) and
    ''' FechaUltimaCompra. The cost and value columns are left empty.
    ''' </summary>
    Public Sub Insertar()
        Dim dtMovimiento As New TBLMOVIMIENTOS
        With dtMovimiento
            .AddNew()
            .BODEGA = Me.Bodega
            .MES = Me.Mes
            .CCOSTOS = Me.Ccostos
            .REFERENCIA = Me.Referencia
            .SALDOINICIAL = Me.SaldoInicial
            .COMPRAS = Me.Compras
            .VENTAS = Me.Ventas
            .ENTRADASESPECIALES = Me.EntradasEspeciales
            .SALIDASESPECIALES = Me.SalidasEspeciales
            .FECHAULTIMACOMPRA = Me.FechaUltimaCompra
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Writes the five quantities back to the existing row with these keys; the keys and the other
    ''' columns are not changed.
    ''' </summary>
    Public Sub Modificar(ByVal Bodega As String, ByVal Mes As String, ByVal Ccostos As String, ByVal Referencia As String)
        Dim dtMovimiento As New TBLMOVIMIENTOS
        With dtMovimiento
            .LoadByPrimaryKey(Bodega, Mes, Ccostos, Referencia)
            .SALDOINICIAL = Me.SaldoInicial
            .COMPRAS = Me.Compras
            .VENTAS = Me.Ventas
            .ENTRADASESPECIALES = Me.EntradasEspeciales
            .SALIDASESPECIALES = Me.SalidasEspeciales
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the row exists. It then also loads the row's five quantities into this object,
    ''' so that the caller can change one and call Modificar; an empty column reads as 0. When the
    ''' row is missing the object is left as it was.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Bodega As String, ByVal Mes As String, ByVal Ccostos As String, ByVal Referencia As String) As Boolean
        Dim dtMovimiento As New TBLMOVIMIENTOS
        With dtMovimiento
            If .LoadByPrimaryKey(Bodega, Mes, Ccostos, Referencia) Then
                Me.SaldoInicial = .SALDOINICIAL
                Me.Compras = .COMPRAS
                Me.Ventas = .VENTAS
                Me.EntradasEspeciales = .ENTRADASESPECIALES
                Me.SalidasEspeciales = .SALIDASESPECIALES
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' The month's stock of a reference in a warehouse, as MovimientoHeredado computes it.
    ''' </summary>
    Public Function CargarKardexSaldosPorBodegaB(ByVal Mes As String, ByVal Referencia As String, ByVal Bodega As String) As Decimal
        Dim dtSaldo As New MovimientoHeredado
        dtSaldo.ConnectionString = Conectar.Conexion
        Return dtSaldo.CargarKardexSaldosPorBodegaB(Mes, Referencia, Bodega)
    End Function

#End Region

End Class
