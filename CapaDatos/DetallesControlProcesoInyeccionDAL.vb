''' <summary>
''' The DetallesControlProcesoInyeccion table.
''' </summary>
Public Class DetallesControlProcesoInyeccionDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Keyed by Id, which is also the second argument; Consecutivo is an ordinary column here.
        MyBase.New("DetallesControlProcesoInyeccion", "Id", New String() {"Id"})
        ' Connection string comes from Conectar.Conexion at construction, falling back to the
        ' MiConnectionString configuration entry.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Filters exist for Consecutivo and Id. Consecutivo shares its name with the key of
    ''' ControlProcesoInyeccionDAL, so rows can be picked by that value as well as by their own Id.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    ''' <summary>
    ''' The single key is Id, so this takes an Id, not a Consecutivo.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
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

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    ''' <summary>
    ''' Firma is stored as plain text; this class does not check it against any employee table.
    ''' </summary>
    Public Property Firma() As String
        Get
            Return GetColumn("Firma")
        End Get
        Set(ByVal Value As String)
            SetColumn("Firma", Value)
        End Set
    End Property

    ''' <summary>
    ''' Hora and Fecha are both Date values written separately; nothing here keeps them consistent
    ''' with each other.
    ''' </summary>
    Public Property Hora() As Date
        Get
            Return GetColumn("Hora")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Hora", Value)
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
    ''' M1 to M5, MD1 to MD5 and T1 to T5 are fifteen columns, all read and written as String.
    ''' Nothing in this class converts them to numbers or checks any range, so callers must validate
    ''' and parse them.
    ''' </summary>
    Public Property M1() As String
        Get
            Return GetColumn("M1")
        End Get
        Set(ByVal Value As String)
            SetColumn("M1", Value)
        End Set
    End Property

    Public Property M2() As String
        Get
            Return GetColumn("M2")
        End Get
        Set(ByVal Value As String)
            SetColumn("M2", Value)
        End Set
    End Property

    Public Property M3() As String
        Get
            Return GetColumn("M3")
        End Get
        Set(ByVal Value As String)
            SetColumn("M3", Value)
        End Set
    End Property

    Public Property M4() As String
        Get
            Return GetColumn("M4")
        End Get
        Set(ByVal Value As String)
            SetColumn("M4", Value)
        End Set
    End Property

    Public Property M5() As String
        Get
            Return GetColumn("M5")
        End Get
        Set(ByVal Value As String)
            SetColumn("M5", Value)
        End Set
    End Property

    ''' <summary>
    ''' The MD columns follow the same pattern as M1 to M5; each literal must match its database
    ''' column exactly.
    ''' </summary>
    Public Property MD1() As String
        Get
            Return GetColumn("MD1")
        End Get
        Set(ByVal Value As String)
            SetColumn("MD1", Value)
        End Set
    End Property

    Public Property MD2() As String
        Get
            Return GetColumn("MD2")
        End Get
        Set(ByVal Value As String)
            SetColumn("MD2", Value)
        End Set
    End Property

    Public Property MD3() As String
        Get
            Return GetColumn("MD3")
        End Get
        Set(ByVal Value As String)
            SetColumn("MD3", Value)
        End Set
    End Property

    Public Property MD4() As String
        Get
            Return GetColumn("MD4")
        End Get
        Set(ByVal Value As String)
            SetColumn("MD4", Value)
        End Set
    End Property

    Public Property MD5() As String
        Get
            Return GetColumn("MD5")
        End Get
        Set(ByVal Value As String)
            SetColumn("MD5", Value)
        End Set
    End Property

    ''' <summary>
    ''' The T columns also pass their literal straight to GetColumn and SetColumn, with no
    ''' conversion beyond String.
    ''' </summary>
    Public Property T1() As String
        Get
            Return GetColumn("T1")
        End Get
        Set(ByVal Value As String)
            SetColumn("T1", Value)
        End Set
    End Property

    Public Property T2() As String
        Get
            Return GetColumn("T2")
        End Get
        Set(ByVal Value As String)
            SetColumn("T2", Value)
        End Set
    End Property

    Public Property T3() As String
        Get
            Return GetColumn("T3")
        End Get
        Set(ByVal Value As String)
            SetColumn("T3", Value)
        End Set
    End Property

    Public Property T4() As String
        Get
            Return GetColumn("T4")
        End Get
        Set(ByVal Value As String)
            SetColumn("T4", Value)
        End Set
    End Property

    Public Property T5() As String
        Get
            Return GetColumn("T5")
        End Get
        Set(ByVal Value As String)
            SetColumn("T5", Value)
        End Set
    End Property

End Class
