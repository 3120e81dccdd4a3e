''' <summary>
''' The TBLDETALLESSALIDASESPECIALES table.
''' </summary>
Public Class TBLDETALLESSALIDASESPECIALES
    Inherits SqlClientEntity

    ''' <summary>
    ''' Key column is "ID" in upper case. The constructor, ColumnNames.ID, LoadByPrimaryKey and the
    ''' ID property all use that spelling.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDETALLESSALIDASESPECIALES", "ID", New String() {"ID"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Each entity gets its own WhereColumns, created at construction and passed through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' NUMERO is the only filter column declared for this table.
        ''' </summary>
        Public ReadOnly Property NUMERO As WhereParameter = Add("NUMERO")
    End Class

    ''' <summary>
    ''' Creates a ColumnNames instance per entity. ColumnNames holds only constants, so the instance
    ''' carries no data of its own, and ColumnNames.ID can be read just as well through the type.
    ''' </summary>
    Public ReadOnly Property MetadataName As New ColumnNames()

    Public Class ColumnNames
        Public Const ID As String = "ID"
    End Class

    ''' <summary>
    ''' Forwards the integer ID to LoadByKeys as the single key value and returns its Boolean
    ''' unchanged.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal ID As Integer) As Boolean
        Return LoadByKeys(ID)
    End Function

    ''' <summary>
    ''' ANULADO and ENSAMBLADO are Integer columns and are compared by numeric value.
    ''' </summary>
    Public Property ANULADO() As Integer
        Get
            Return GetColumn("ANULADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ANULADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' CANTIDAD, DESCUENTO, TARIFAIVA and VALOR are Decimal and stored one by one. Nothing here
    ''' derives one from another.
    ''' </summary>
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

    Public Property DESCRIPCION() As String
        Get
            Return GetColumn("DESCRIPCION")
        End Get
        Set(ByVal Value As String)
            SetColumn("DESCRIPCION", Value)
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

    Public Property NUMERO() As String
        Get
            Return GetColumn("NUMERO")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUMERO", Value)
        End Set
    End Property

    ''' <summary>
    ''' PENDIENTE is a String, unlike the Integer ANULADO and ENSAMBLADO, so its values are matched
    ''' as text: "0" and "00" are different.
    ''' </summary>
    Public Property PENDIENTE() As String
        Get
            Return GetColumn("PENDIENTE")
        End Get
        Set(ByVal Value As String)
            SetColumn("PENDIENTE", Value)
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

    Public Property TARIFAIVA() As Decimal
        Get
            Return GetColumn("TARIFAIVA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TARIFAIVA", Value)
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
