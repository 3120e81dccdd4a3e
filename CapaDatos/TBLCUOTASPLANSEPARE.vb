''' <summary>
''' The TBLCUOTASPLANSEPARE table.
''' </summary>
Public Class TBLCUOTASPLANSEPARE
    Inherits SqlClientEntity

    Public Sub New()
        ' Id is both the second argument and the only key column, the same pattern as TBLCOSTOS.
        MyBase.New("TBLCUOTASPLANSEPARE", "Id", New String() {"Id"})
        ' Each instance reads its connection string from Conectar.Conexion at construction.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Initialized once per instance, so Where always returns the same WhereColumns.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Rows can be filtered by Numero or by ReciboCaja but not by Id; Id lookups go through
        ''' LoadByPrimaryKey.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
        Public ReadOnly Property ReciboCaja As WhereParameter = Add("ReciboCaja")
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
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
    ''' NumeroCuota, SaldoActual and Valor are stored exactly as given; nothing in this class
    ''' computes one from the others.
    ''' </summary>
    Public Property NumeroCuota() As Integer
        Get
            Return GetColumn("NumeroCuota")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("NumeroCuota", Value)
        End Set
    End Property

    Public Property ReciboCaja() As String
        Get
            Return GetColumn("ReciboCaja")
        End Get
        Set(ByVal Value As String)
            SetColumn("ReciboCaja", Value)
        End Set
    End Property

    Public Property SaldoActual() As Decimal
        Get
            Return GetColumn("SaldoActual")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("SaldoActual", Value)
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
