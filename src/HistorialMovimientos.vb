' Builds one movement-history record in memory and writes it as a new row of
' TBLHISTORIALMOVIMIENTOS. Callers set the properties first and then call Insertar. The class does
' no reading, computing or validation of its own, so the balances SaldoInicial, Suma, Resta and
' SaldoFinal are stored exactly as the caller gives them.
Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Public Class HistorialMovimientos

#Region "Atributos"
    Private _Id As Integer
    Private _Usuario As String
    ''' <summary>
    ''' The class never fills this itself. A Date left unassigned is stored as the type's default
    ''' value.
    ''' </summary>
    Private _Fecha As Date
    Private _Numero As String
    Private _Modulo As String
    Private _Proceso As String
    Private _Referencia As String
    Private _Bodega As String
    ''' <summary>
    ''' The four balance fields are independent of each other. Nothing here checks that SaldoFinal
    ''' equals SaldoInicial plus Suma minus Resta.
    ''' </summary>
    Private _SaldoInicial As Decimal
    Private _Suma As Decimal
    Private _Resta As Decimal
    Private _SaldoFinal As Decimal
    Private _Lote As String
    Private _Rollo As Integer
#End Region

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property
    Public Property Usuario() As String
        Get
            Return _Usuario
        End Get
        Set(ByVal Value As String)
            _Usuario = Value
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
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Public Property Modulo() As String
        Get
            Return _Modulo
        End Get
        Set(ByVal Value As String)
            _Modulo = Value
        End Set
    End Property
    Public Property Proceso() As String
        Get
            Return _Proceso
        End Get
        Set(ByVal Value As String)
            _Proceso = Value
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
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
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
    Public Property Suma() As Decimal
        Get
            Return _Suma
        End Get
        Set(ByVal Value As Decimal)
            _Suma = Value
        End Set
    End Property
    Public Property Resta() As Decimal
        Get
            Return _Resta
        End Get
        Set(ByVal Value As Decimal)
            _Resta = Value
        End Set
    End Property
    Public Property SaldoFinal() As Decimal
        Get
            Return _SaldoFinal
        End Get
        Set(ByVal Value As Decimal)
            _SaldoFinal = Value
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
    ''' Each call adds a new row, so calling it twice records the same movement twice. Only the
    ''' eleven fields assigned below are copied into the row.
    ''' </summary>
    Public Sub Insertar()
        Dim objHistorial As New CapaDatos.TBLHISTORIALMOVIMIENTOS
        With objHistorial
            ' AddNew starts a fresh row in a new entity instance, so the assignments below fill
            ' that row and never an existing one.
            .AddNew()
            .Usuario = _Usuario
            .Fecha = _Fecha
            .Numero = _Numero
            .Modulo = _Modulo
            .Proceso = _Proceso
            .Referencia = _Referencia
            .Bodega = _Bodega
            .SaldoInicial = _SaldoInicial
            .Suma = _Suma
            .Resta = _Resta
            .SaldoFinal = _SaldoFinal
            ' Save writes the new row. Any failure raised by the data layer goes straight to the
            ' caller.
            .Save()
        End With
    End Sub

End Class
