''' <summary>
''' The TBLDISTRIBUCIONESPAGO table.
''' </summary>
Public Class TBLDISTRIBUCIONESPAGO
    Inherits SqlClientEntity

    ''' <summary>
    ''' The base constructor receives the table name, "Id" and a one-element key array holding "Id".
    ''' LoadByPrimaryKey and the Id property both work on that same column.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDISTRIBUCIONESPAGO", "Id", New String() {"Id"})
        ' This runs after MyBase.New, so Conectar.Conexion replaces any connection string the base
        ' constructor set. Each new instance takes whatever value Conectar.Conexion holds when it
        ' is created.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where is built once per instance and passed through Track before it is stored. Its only
    ''' filterable column is Numero, so neither the key Id nor any other column can be filtered
    ''' through it.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' This takes an Integer because the Id property is an Integer. The value goes to LoadByKeys as
    ''' the single key matching the one-element key array from the constructor, and the Boolean that
    ''' LoadByKeys returns is passed back unchanged.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Each property below reads and writes one column by its literal name through GetColumn and
    ''' SetColumn. If a column is renamed, both the Get string and the Set string must change
    ''' together.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Cheque() As String
        Get
            Return GetColumn("Cheque")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cheque", Value)
        End Set
    End Property

    Public Property Consignacion() As String
        Get
            Return GetColumn("Consignacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Consignacion", Value)
        End Set
    End Property

    Public Property Devuelta() As Decimal
        Get
            Return GetColumn("Devuelta")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Devuelta", Value)
        End Set
    End Property

    Public Property Entidad() As String
        Get
            Return GetColumn("Entidad")
        End Get
        Set(ByVal Value As String)
            SetColumn("Entidad", Value)
        End Set
    End Property

    Public Property Espera() As Integer
        Get
            Return GetColumn("Espera")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Espera", Value)
        End Set
    End Property

    Public Property FECHACREACION() As Date
        Get
            Return GetColumn("FECHACREACION")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHACREACION", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fechacobro is typed String here, while FECHACREACION and Fechahora are Date, so this column
    ''' is read and assigned as text.
    ''' </summary>
    Public Property Fechacobro() As String
        Get
            Return GetColumn("Fechacobro")
        End Get
        Set(ByVal Value As String)
            SetColumn("Fechacobro", Value)
        End Set
    End Property

    Public Property Fechahora() As Date
        Get
            Return GetColumn("Fechahora")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fechahora", Value)
        End Set
    End Property

    Public Property Formapago() As String
        Get
            Return GetColumn("Formapago")
        End Get
        Set(ByVal Value As String)
            SetColumn("Formapago", Value)
        End Set
    End Property

    ''' <summary>
    ''' Id is the key column named in the constructor's key array, and its Integer type matches the
    ''' parameter of LoadByPrimaryKey.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
        End Set
    End Property

    ''' <summary>
    ''' Numero is the column exposed for filtering as Where.Numero.
    ''' </summary>
    Public Property Numero() As Integer
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Numero", Value)
        End Set
    End Property

    Public Property Origen() As Integer
        Get
            Return GetColumn("Origen")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Origen", Value)
        End Set
    End Property

    Public Property Saldo_inicial() As Decimal
        Get
            Return GetColumn("Saldo_inicial")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Saldo_inicial", Value)
        End Set
    End Property

    Public Property Terminal() As String
        Get
            Return GetColumn("Terminal")
        End Get
        Set(ByVal Value As String)
            SetColumn("Terminal", Value)
        End Set
    End Property

    Public Property Tipo() As String
        Get
            Return GetColumn("Tipo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Tipo", Value)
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

    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

End Class
