''' <summary>
''' The TBLDETALLESFACTURAS table.
''' </summary>
Public Class TBLDETALLESFACTURAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' The key column "ID" is given both as its own argument and as the single entry of the key
    ''' array. LoadByPrimaryKey therefore takes one value.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDETALLESFACTURAS", "ID", New String() {"ID"})
        ' Each instance copies the connection string from Conectar.Conexion at construction.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The initializer creates the two-column filter set after MyBase.New and registers it through
    ''' Track before the constructor body continues.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Unlike the other detail tables shown, this filter set exposes ID as well as NUMERO. A row
    ''' can therefore be selected by key either through Where or through LoadByPrimaryKey.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' The ID filter uses the same upper-case literal as the key array and the ID accessor.
        ''' </summary>
        Public ReadOnly Property ID As WhereParameter = Add("ID")
        ''' <summary>
        ''' NUMERO is a String column, so filtering on it compares against the text as stored.
        ''' </summary>
        Public ReadOnly Property NUMERO As WhereParameter = Add("NUMERO")
    End Class

    ''' <summary>
    ''' A single key value matches the one-entry key array. For example, LoadByPrimaryKey(40) looks
    ''' up the row with ID 40 and returns LoadByKeys' Boolean unchanged.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal ID As Integer) As Boolean
        Return LoadByKeys(ID)
    End Function

    Public Property ANULADO() As Integer
        Get
            Return GetColumn("ANULADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ANULADO", Value)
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

    Public Property CCOSTOS() As String
        Get
            Return GetColumn("CCOSTOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CCOSTOS", Value)
        End Set
    End Property

    ''' <summary>
    ''' CODIGO and CODIGOPROD are two separate String columns, each reached only through its own
    ''' literal. Setting one leaves the other untouched.
    ''' </summary>
    Public Property CODIGO() As String
        Get
            Return GetColumn("CODIGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO", Value)
        End Set
    End Property

    Public Property CODIGOPROD() As String
        Get
            Return GetColumn("CODIGOPROD")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGOPROD", Value)
        End Set
    End Property

    ''' <summary>
    ''' COSTO, VALOR and DESCUENTO are separate Decimal columns. No margin or net value is derived
    ''' from them in this class.
    ''' </summary>
    Public Property COSTO() As Decimal
        Get
            Return GetColumn("COSTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTO", Value)
        End Set
    End Property

    Public Property DESCRIPCION() As String
        Get
            Return GetColumn("DESCRIPCION")
        End Get
        Set(ByVal Value As String)
            SetColumn("DESCRIPCION", Value)
        End Set
    End Property

    ''' <summary>
    ''' DESCRIPCIONDOS is a second, independent description column alongside DESCRIPCION.
    ''' </summary>
    Public Property DESCRIPCIONDOS() As String
        Get
            Return GetColumn("DESCRIPCIONDOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DESCRIPCIONDOS", Value)
        End Set
    End Property

    Public Property DESCUENTO() As Decimal
        Get
            Return GetColumn("DESCUENTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DESCUENTO", Value)
        End Set
    End Property

    ''' <summary>
    ''' DETALLEENSAMBLADO and ENSAMBLADO are Integer, but IDENSAMBLADO is String. Moving a value
    ''' between IDENSAMBLADO and either of the other two needs a type conversion.
    ''' </summary>
    Public Property DETALLEENSAMBLADO() As Integer
        Get
            Return GetColumn("DETALLEENSAMBLADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("DETALLEENSAMBLADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' DOLARES is stored apart from VALOR, and nothing here converts between the two amounts.
    ''' </summary>
    Public Property DOLARES() As Decimal
        Get
            Return GetColumn("DOLARES")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DOLARES", Value)
        End Set
    End Property

    Public Property ENSAMBLADO() As Integer
        Get
            Return GetColumn("ENSAMBLADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ENSAMBLADO", Value)
        End Set
    End Property

    Public Property GRUPO() As String
        Get
            Return GetColumn("GRUPO")
        End Get
        Set(ByVal Value As String)
            SetColumn("GRUPO", Value)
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

    Public Property IDENSAMBLADO() As String
        Get
            Return GetColumn("IDENSAMBLADO")
        End Get
        Set(ByVal Value As String)
            SetColumn("IDENSAMBLADO", Value)
        End Set
    End Property

    Public Property NUMERO() As String
        Get
            Return GetColumn("NUMERO")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUMERO", Value)
        End Set
    End Property

    ''' <summary>
    ''' NUMEROPEDIDO, NUMEROREMISION and ORDENDECOMPRA are held as text. This class does not check
    ''' that they refer to existing documents.
    ''' </summary>
    Public Property NUMEROPEDIDO() As String
        Get
            Return GetColumn("NUMEROPEDIDO")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUMEROPEDIDO", Value)
        End Set
    End Property

    Public Property NUMEROREMISION() As String
        Get
            Return GetColumn("NUMEROREMISION")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUMEROREMISION", Value)
        End Set
    End Property

    Public Property ORDENDECOMPRA() As String
        Get
            Return GetColumn("ORDENDECOMPRA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ORDENDECOMPRA", Value)
        End Set
    End Property

    ''' <summary>
    ''' PLANPROD and GRUPO are String columns with no format enforced here.
    ''' </summary>
    Public Property PLANPROD() As String
        Get
            Return GetColumn("PLANPROD")
        End Get
        Set(ByVal Value As String)
            SetColumn("PLANPROD", Value)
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

    Public Property SERIE() As String
        Get
            Return GetColumn("SERIE")
        End Get
        Set(ByVal Value As String)
            SetColumn("SERIE", Value)
        End Set
    End Property

    ''' <summary>
    ''' TARIFAIVA is Decimal and stored as set. This class applies it to no amount.
    ''' </summary>
    Public Property TARIFAIVA() As Decimal
        Get
            Return GetColumn("TARIFAIVA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TARIFAIVA", Value)
        End Set
    End Property

    ''' <summary>
    ''' UNIDADMEDIDA is free text. CANTIDAD is not converted between units anywhere in this class.
    ''' </summary>
    Public Property UNIDADMEDIDA() As String
        Get
            Return GetColumn("UNIDADMEDIDA")
        End Get
        Set(ByVal Value As String)
            SetColumn("UNIDADMEDIDA", Value)
        End Set
    End Property

    Public Property VALOR() As Decimal
        Get
            Return GetColumn("VALOR")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALOR", Value)
        End Set
    End Property

End Class
