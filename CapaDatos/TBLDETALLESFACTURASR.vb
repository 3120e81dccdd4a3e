''' <summary>
''' The TBLDETALLESFACTURASR table.
''' </summary>
Public Class TBLDETALLESFACTURASR
    Inherits SqlClientEntity

    ''' <summary>
    ''' The table name, "ID" and a single-entry key array go to the base class. This pairing is why
    ''' LoadByPrimaryKey needs exactly one value.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDETALLESFACTURASR", "ID", New String() {"ID"})
        ' The connection string is read from Conectar.Conexion when each instance is constructed.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' This initializer runs after MyBase.New, so the filter set is registered through Track before
    ''' the connection string is set.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' NUMERO is the only filter column. DIVISION and REFERENCIA, though present as accessors,
    ''' cannot be filtered through Where in this class.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property NUMERO As WhereParameter = Add("NUMERO")
    End Class

    ''' <summary>
    ''' The one ID value matches the one key name. LoadByPrimaryKey(9) asks for the row with ID 9,
    ''' and the Boolean from LoadByKeys is passed back.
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

    ''' <summary>
    ''' BASE is declared Integer, so any value assigned must fit an Integer. It is kept separate
    ''' from the Decimal amount columns.
    ''' </summary>
    Public Property BASE() As Integer
        Get
            Return GetColumn("BASE")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("BASE", Value)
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
    ''' This table has CODIGOPROD but no CODIGO accessor, so only the product code column can be
    ''' read or written through this class.
    ''' </summary>
    Public Property CODIGOPROD() As String
        Get
            Return GetColumn("CODIGOPROD")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGOPROD", Value)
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
    ''' DIVISION and MITAD are Integer columns stored as set. This class computes neither from the
    ''' other values.
    ''' </summary>
    Public Property DIVISION() As Integer
        Get
            Return GetColumn("DIVISION")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("DIVISION", Value)
        End Set
    End Property

    ''' <summary>
    ''' DOLARES and VALOR are separate Decimal amounts, and nothing here converts one into the
    ''' other.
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

    Public Property ID() As Integer
        Get
            Return GetColumn("ID")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ID", Value)
        End Set
    End Property

    Public Property MITAD() As Integer
        Get
            Return GetColumn("MITAD")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("MITAD", Value)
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

    ''' <summary>
    ''' PERSONAS is Decimal, not Integer, so fractional values are accepted and stored.
    ''' </summary>
    Public Property PERSONAS() As Decimal
        Get
            Return GetColumn("PERSONAS")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PERSONAS", Value)
        End Set
    End Property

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
    ''' TARIFAIVA, DESCUENTO and CANTIDAD are Decimal columns. This class derives no tax or total
    ''' from them.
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
    ''' UNIDADMEDIDA is free text. No unit conversion is applied to CANTIDAD here.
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
