''' <summary>
''' The DetallesPlanillasControlFotoCeldas table.
''' </summary>
Public Class DetallesPlanillasControlFotoCeldasDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds to DetallesPlanillasControlFotoCeldas, with Id given both as IdentityColumn and as
        ' the single entry of KeyColumns.
        MyBase.New("DetallesPlanillasControlFotoCeldas", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Runs after MyBase.New and before ConnectionString is set, since VB performs member
    ''' initializers at that point of the constructor.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Registers Consecutivo and then Id, in declaration order, as the filter columns available
        ''' on Where.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Constant for the key column name, usable where a compile-time string is required, such
        ''' as a Select Case label.
        ''' </summary>
        Public Const Id As String = "Id"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        ' Passes the one Id to LoadByKeys and returns its Boolean unchanged.
        Return LoadByKeys(Id)
    End Function

    Public Property Consecutivo() As Integer
        Get
            Return GetColumn("Consecutivo")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Consecutivo", Value)
        End Set
    End Property

    Public Property Empresa() As String
        Get
            Return GetColumn("Empresa")
        End Get
        Set(ByVal Value As String)
            SetColumn("Empresa", Value)
        End Set
    End Property

    Public Property Estado() As String
        Get
            Return GetColumn("Estado")
        End Get
        Set(ByVal Value As String)
            SetColumn("Estado", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fecha is a Date, and any time-of-day part in the value is passed to SetColumn as given.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property Firma() As String
        Get
            Return GetColumn("Firma")
        End Get
        Set(ByVal Value As String)
            SetColumn("Firma", Value)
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

    ''' <summary>
    ''' NumeroCajas is typed Decimal, so this property accepts fractional values such as 3.5.
    ''' </summary>
    Public Property NumeroCajas() As Decimal
        Get
            Return GetColumn("NumeroCajas")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("NumeroCajas", Value)
        End Set
    End Property

    ''' <summary>
    ''' NumeroOrden is held as a String, so comparing two values in VB orders them as text, where
    ''' "10" sorts before "9".
    ''' </summary>
    Public Property NumeroOrden() As String
        Get
            Return GetColumn("NumeroOrden")
        End Get
        Set(ByVal Value As String)
            SetColumn("NumeroOrden", Value)
        End Set
    End Property

    Public Property QuienRecibe() As String
        Get
            Return GetColumn("QuienRecibe")
        End Get
        Set(ByVal Value As String)
            SetColumn("QuienRecibe", Value)
        End Set
    End Property

End Class
