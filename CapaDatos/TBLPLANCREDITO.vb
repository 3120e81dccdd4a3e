''' <summary>
''' The TBLPLANCREDITO table.
''' </summary>
Public Class TBLPLANCREDITO
    Inherits SqlClientEntity

    Public Sub New()
        ' Numero, a text column, is the only key. The second base argument is Nothing here, as in
        ' every text-keyed table in this layer.
        MyBase.New("TBLPLANCREDITO", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Created once per instance by the initializer, so a filter set on one plan object does not
    ''' carry over to another.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Factura can be filtered through Where but has no constant in ColumnNames, which names
        ''' only Nit and Numero.
        ''' </summary>
        Public ReadOnly Property Factura As WhereParameter = Add("Factura")
        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Text constants let callers name columns without literal strings; both values match the
    ''' spelling the properties pass to GetColumn and SetColumn.
    ''' </summary>
    Public Class ColumnNames
        Public Const Nit As String = "Nit"
        Public Const Numero As String = "Numero"
    End Class

    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        ' The Numero text is passed as the value for the single key column set up in the
        ' constructor.
        Return LoadByKeys(Numero)
    End Function

    Public Property ConfiguracionCredito() As String
        Get
            Return GetColumn("ConfiguracionCredito")
        End Get
        Set(ByVal Value As String)
            SetColumn("ConfiguracionCredito", Value)
        End Set
    End Property

    ''' <summary>
    ''' CuotaInicial, Valor, Interes and InteresMora are separate Decimal columns. No setter here
    ''' derives one from another, so callers must keep them consistent.
    ''' </summary>
    Public Property CuotaInicial() As Decimal
        Get
            Return GetColumn("CuotaInicial")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("CuotaInicial", Value)
        End Set
    End Property

    ''' <summary>
    ''' Dias is an Integer while Meses is a Decimal, so a term in months can carry a fractional part
    ''' but a day count cannot.
    ''' </summary>
    Public Property Dias() As Integer
        Get
            Return GetColumn("Dias")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Dias", Value)
        End Set
    End Property

    Public Property Factura() As String
        Get
            Return GetColumn("Factura")
        End Get
        Set(ByVal Value As String)
            SetColumn("Factura", Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter converts whatever GetColumn returns to Date by Visual Basic's implicit
    ''' conversion.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property FormaPago() As String
        Get
            Return GetColumn("FormaPago")
        End Get
        Set(ByVal Value As String)
            SetColumn("FormaPago", Value)
        End Set
    End Property

    Public Property Interes() As Decimal
        Get
            Return GetColumn("Interes")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Interes", Value)
        End Set
    End Property

    Public Property InteresMora() As Decimal
        Get
            Return GetColumn("InteresMora")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("InteresMora", Value)
        End Set
    End Property

    Public Property Meses() As Decimal
        Get
            Return GetColumn("Meses")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Meses", Value)
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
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

    ''' <summary>
    ''' An Integer count of instalments. Nothing in this class ties it to Meses, Dias or Valor.
    ''' </summary>
    Public Property NumeroCuotas() As Integer
        Get
            Return GetColumn("NumeroCuotas")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("NumeroCuotas", Value)
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor", Value)
        End Set
    End Property

End Class
