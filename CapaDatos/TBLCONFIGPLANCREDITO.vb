''' <summary>
''' The TBLCONFIGPLANCREDITO table.
''' </summary>
Public Class TBLCONFIGPLANCREDITO
    Inherits SqlClientEntity

    Public Sub New()
        ' Keyed by Codigo alone, a single String value, which is all LoadByPrimaryKey passes.
        MyBase.New("TBLCONFIGPLANCREDITO", Nothing, New String() {"Codigo"})
        ConnectionString = Conectar.Conexion
    End Sub

    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Filters exist for Codigo and Nombre only. The other mapped columns, such as Vendedor and the
    ''' interest rates, have no parameter here.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Codigo As WhereParameter = Add("Codigo")
        Public ReadOnly Property Nombre As WhereParameter = Add("Nombre")
    End Class

    Public Function LoadByPrimaryKey(ByVal Codigo As String) As Boolean
        Return LoadByKeys(Codigo)
    End Function

    Public Property Codigo() As String
        Get
            Return GetColumn("Codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Codigo", Value)
        End Set
    End Property

    Public Property CuentaBanco() As String
        Get
            Return GetColumn("CuentaBanco")
        End Get
        Set(ByVal Value As String)
            SetColumn("CuentaBanco", Value)
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return GetColumn("CuentaContable")
        End Get
        Set(ByVal Value As String)
            SetColumn("CuentaContable", Value)
        End Set
    End Property

    ''' <summary>
    ''' Interes and InteresMora are Decimal, so a rate comes back exactly as it was written. Nothing
    ''' in this class computes with them.
    ''' </summary>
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

    ''' <summary>
    ''' Decimal rather than Integer, so a fractional value is kept as stored.
    ''' </summary>
    Public Property Meses() As Decimal
        Get
            Return GetColumn("Meses")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Meses", Value)
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return GetColumn("Nombre")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre", Value)
        End Set
    End Property

    ''' <summary>
    ''' A text column. TBLCONFIGPLANSEPARE offers a filter parameter for Vendedor, but this class
    ''' does not.
    ''' </summary>
    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
        End Set
    End Property

End Class
