''' <summary>
''' The TBLDETALLESTRASLADOSBODEGAS table.
''' </summary>
Public Class TBLDETALLESTRASLADOSBODEGAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Key column "Id" is both the second constructor argument and the only key. This class has no
    ''' ColumnNames, so these literals are the only record of the key name.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDETALLESTRASLADOSBODEGAS", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' One WhereColumns per instance, built at construction and passed through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Id and Numero can both be filtered, so rows can be narrowed by key through Where as well
        ''' as loaded through LoadByPrimaryKey.
        ''' </summary>
        Public ReadOnly Property Id As WhereParameter = Add("Id")
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Passes the integer Id to LoadByKeys as the sole key value and returns its Boolean.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Anulado and Ensamblado are Integer columns, set and tested as numbers.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
        End Set
    End Property

    ''' <summary>
    ''' Ccostos and CcostosDesde are separate String columns.
    ''' </summary>
    Public Property Ccostos() As String
        Get
            Return GetColumn("Ccostos")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ccostos", Value)
        End Set
    End Property

    ''' <summary>
    ''' s_CcostosDesde further down writes the same CcostosDesde column, so the two properties share
    ''' one stored value. A write through either one is what the other reads next.
    ''' </summary>
    Public Property CcostosDesde() As String
        Get
            Return GetColumn("CcostosDesde")
        End Get
        Set(ByVal Value As String)
            SetColumn("CcostosDesde", Value)
        End Set
    End Property

    Public Property Cliente() As String
        Get
            Return GetColumn("Cliente")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cliente", Value)
        End Set
    End Property

    ''' <summary>
    ''' DESCUENTO is spelled in upper case while its neighbours are mixed case. The literal must
    ''' stay as written for GetColumn and SetColumn to address this column.
    ''' </summary>
    Public Property DESCUENTO() As Decimal
        Get
            Return GetColumn("DESCUENTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DESCUENTO", Value)
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return GetColumn("Descripcion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Descripcion", Value)
        End Set
    End Property

    Public Property Ensamblado() As Integer
        Get
            Return GetColumn("Ensamblado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Ensamblado", Value)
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
    ''' Lote is a String, so lot codes keep leading zeros and letters exactly as given.
    ''' </summary>
    Public Property Lote() As String
        Get
            Return GetColumn("Lote")
        End Get
        Set(ByVal Value As String)
            SetColumn("Lote", Value)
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

    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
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

    ''' <summary>
    ''' Gives a String view of CcostosDesde that turns an empty input into Nothing before it is
    ''' stored. Visual Basic's = treats Nothing and "" as equal, so both of those store Nothing,
    ''' while " " (a single space) is stored as is.
    ''' </summary>
    Public Property s_CcostosDesde() As String
        Get
            ' CStr is applied to whatever GetColumn returns, so a non-string value comes back as
            ' text.
            Return CStr(GetColumn("CcostosDesde"))
        End Get
        Set(ByVal Value As String)
            SetColumn("CcostosDesde", If(Value = "", Nothing, Value))
        End Set
    End Property

End Class
