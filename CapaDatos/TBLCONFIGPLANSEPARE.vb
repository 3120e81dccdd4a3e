''' <summary>
''' The TBLCONFIGPLANSEPARE table.
''' </summary>
Public Class TBLCONFIGPLANSEPARE
    Inherits SqlClientEntity

    Public Sub New()
        ' Keyed by the Integer column Id, so LoadByPrimaryKey takes an Integer to match.
        MyBase.New("TBLCONFIGPLANSEPARE", Nothing, New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Filters exist for the key Id and for Vendedor, the same two columns named in ColumnNames
    ''' below.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Id As WhereParameter = Add("Id")
        Public ReadOnly Property Vendedor As WhereParameter = Add("Vendedor")
    End Class

    ''' <summary>
    ''' Constants hold the column names Id and Vendedor for code that needs them as strings.
    ''' CuentaBanco and CuentaContable have no constant.
    ''' </summary>
    Public Class ColumnNames
        Public Const Id As String = "Id"
        Public Const Vendedor As String = "Vendedor"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' The two account columns are text and are neither keys nor filters.
    ''' </summary>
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

    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
        End Set
    End Property

    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
        End Set
    End Property

End Class
