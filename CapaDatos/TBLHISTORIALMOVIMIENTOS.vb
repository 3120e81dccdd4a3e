''' <summary>
''' The TBLHISTORIALMOVIMIENTOS table.
''' </summary>
Public Class TBLHISTORIALMOVIMIENTOS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Only the table name is passed, with Nothing for both other arguments; no key columns are
    ''' given, so unlike the keyed tables below this class offers no LoadByPrimaryKey.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLHISTORIALMOVIMIENTOS", Nothing, Nothing)
        ' Each instance takes its connection string from Conectar.Conexion when it is constructed.
        ConnectionString = Conectar.Conexion
    End Sub

    Public Property Bodega() As String
        Get
            ' Every getter calls the same GetColumn, and its result is converted to the property's
            ' declared type on return (String here, Date or Decimal further down).
            Return GetColumn("Bodega")
        End Get
        Set(ByVal Value As String)
            ' The literal is the column that is written, and it must stay identical to the
            ' getter's literal or a value set here would not be read back. Renaming the property
            ' leaves the column untouched.
            SetColumn("Bodega", Value)
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property Modulo() As String
        Get
            Return GetColumn("Modulo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Modulo", Value)
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    Public Property Proceso() As String
        Get
            Return GetColumn("Proceso")
        End Get
        Set(ByVal Value As String)
            SetColumn("Proceso", Value)
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
        End Set
    End Property

    ''' <summary>
    ''' Resta, Suma, SaldoInicial and SaldoFinal are four independent stored Decimals. Nothing in
    ''' this class derives SaldoFinal from the others, so each column holds only what a caller
    ''' assigns.
    ''' </summary>
    Public Property Resta() As Decimal
        Get
            Return GetColumn("Resta")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Resta", Value)
        End Set
    End Property

    Public Property SaldoFinal() As Decimal
        Get
            Return GetColumn("SaldoFinal")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("SaldoFinal", Value)
        End Set
    End Property

    Public Property SaldoInicial() As Decimal
        Get
            Return GetColumn("SaldoInicial")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("SaldoInicial", Value)
        End Set
    End Property

    Public Property Suma() As Decimal
        Get
            Return GetColumn("Suma")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Suma", Value)
        End Set
    End Property

    Public Property Usuario() As String
        Get
            Return GetColumn("Usuario")
        End Get
        Set(ByVal Value As String)
            SetColumn("Usuario", Value)
        End Set
    End Property

End Class
