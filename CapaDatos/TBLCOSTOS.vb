''' <summary>
''' The TBLCOSTOS table.
''' </summary>
Public Class TBLCOSTOS
    Inherits SqlClientEntity

    Public Sub New()
        ' Passes the table name, the column name ID as the second argument, and ID as the single
        ' key column; LoadByPrimaryKey relies on that one-entry key list.
        MyBase.New("TBLCOSTOS", "ID", New String() {"ID"})
        ' Each instance takes its connection string from the shared Conectar.Conexion while it is
        ' built, after the base constructor has run.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The initializer runs once per instance, after the base constructor and before the connection
    ''' string line, so every read of Where returns the same WhereColumns object.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' ID is the only column this entity offers for filtering.
        ''' </summary>
        Public ReadOnly Property ID As WhereParameter = Add("ID")
    End Class

    Public Function LoadByPrimaryKey(ByVal ID As Integer) As Boolean
        ' The one key value lands in the position of ID in the key list given to the base
        ' constructor.
        Return LoadByKeys(ID)
    End Function

    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    Public Property CANTIDAD() As Decimal
        Get
            Return GetColumn("CANTIDAD")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("CANTIDAD", Value)
        End Set
    End Property

    Public Property COSTO() As Decimal
        Get
            Return GetColumn("COSTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTO", Value)
        End Set
    End Property

    Public Property COSTOPONDERADO() As Decimal
        Get
            Return GetColumn("COSTOPONDERADO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTOPONDERADO", Value)
        End Set
    End Property

    Public Property FECHA() As Date
        Get
            Return GetColumn("FECHA")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHA", Value)
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return GetColumn("ID")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ID", Value)
        End Set
    End Property

    Public Property REFERENCIA() As String
        Get
            Return GetColumn("REFERENCIA")
        End Get
        Set(ByVal Value As String)
            SetColumn("REFERENCIA", Value)
        End Set
    End Property

End Class
