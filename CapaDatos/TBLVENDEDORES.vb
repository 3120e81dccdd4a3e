''' <summary>
''' The TBLVENDEDORES table.
''' </summary>
Public Class TBLVENDEDORES
    Inherits SqlClientEntity

    Public Sub New()
        ' The key array holds only "CODIGO"; Nothing is passed as the second argument, as in the
        ' other single-key String tables here.
        MyBase.New("TBLVENDEDORES", Nothing, New String() {"CODIGO"})
        ' Runs after MyBase.New and after the Where initializer, so Conectar.Conexion is read
        ' once, when each instance is constructed.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The same WhereColumns object is returned on every access; its initializer runs once per
    ''' instance and passes the object to Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        ''' <summary>
        ''' Only CODIGO and NOMBRE are registered with Add, out of the twenty columns exposed below.
        ''' </summary>
        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
    End Class

    ''' <summary>
    ''' Returns LoadByKeys' Boolean; the argument takes the place of "CODIGO" in the key array.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal CODIGO As String) As Boolean
        Return LoadByKeys(CODIGO)
    End Function

    Public Property CARGO() As String
        Get
            Return GetColumn("CARGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CARGO", Value)
        End Set
    End Property

    Public Property CATEGORIA() As String
        Get
            Return GetColumn("CATEGORIA")
        End Get
        Set(ByVal Value As String)
            SetColumn("CATEGORIA", Value)
        End Set
    End Property

    ''' <summary>
    ''' CEDULA and CELULAR are typed String, not numeric.
    ''' </summary>
    Public Property CEDULA() As String
        Get
            Return GetColumn("CEDULA")
        End Get
        Set(ByVal Value As String)
            SetColumn("CEDULA", Value)
        End Set
    End Property

    Public Property CELULAR() As String
        Get
            Return GetColumn("CELULAR")
        End Get
        Set(ByVal Value As String)
            SetColumn("CELULAR", Value)
        End Set
    End Property

    Public Property CLASIFICACION() As String
        Get
            Return GetColumn("CLASIFICACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLASIFICACION", Value)
        End Set
    End Property

    Public Property CODIGO() As String
        Get
            Return GetColumn("CODIGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO", Value)
        End Set
    End Property

    ''' <summary>
    ''' COMISION is typed Decimal, like the four RECAUDO columns further down.
    ''' </summary>
    Public Property COMISION() As Decimal
        Get
            Return GetColumn("COMISION")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COMISION", Value)
        End Set
    End Property

    ''' <summary>
    ''' DIRECCION, EMAIL and LOCALIZACION are String columns with no Where entry.
    ''' </summary>
    Public Property DIRECCION() As String
        Get
            Return GetColumn("DIRECCION")
        End Get
        Set(ByVal Value As String)
            SetColumn("DIRECCION", Value)
        End Set
    End Property

    Public Property EMAIL() As String
        Get
            Return GetColumn("EMAIL")
        End Get
        Set(ByVal Value As String)
            SetColumn("EMAIL", Value)
        End Set
    End Property

    ''' <summary>
    ''' FECHAINGRESO and FECHANACIMIENTO are typed Date, a value type, so their getters cannot hand
    ''' back Nothing.
    ''' </summary>
    Public Property FECHAINGRESO() As Date
        Get
            Return GetColumn("FECHAINGRESO")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHAINGRESO", Value)
        End Set
    End Property

    Public Property FECHANACIMIENTO() As Date
        Get
            Return GetColumn("FECHANACIMIENTO")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHANACIMIENTO", Value)
        End Set
    End Property

    Public Property LOCALIZACION() As String
        Get
            Return GetColumn("LOCALIZACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("LOCALIZACION", Value)
        End Set
    End Property

    ''' <summary>
    ''' NOMBRE is the second column, after CODIGO, that Where can filter on.
    ''' </summary>
    Public Property NOMBRE() As String
        Get
            Return GetColumn("NOMBRE")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE", Value)
        End Set
    End Property

    Public Property PERSONA() As String
        Get
            Return GetColumn("PERSONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("PERSONA", Value)
        End Set
    End Property

    ''' <summary>
    ''' RECAUDO0, RECAUDO30, RECAUDO60 and RECAUDO90 are four separate Decimal columns; each
    ''' property names its own column string, so none is read from another.
    ''' </summary>
    Public Property RECAUDO0() As Decimal
        Get
            Return GetColumn("RECAUDO0")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RECAUDO0", Value)
        End Set
    End Property

    Public Property RECAUDO30() As Decimal
        Get
            Return GetColumn("RECAUDO30")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RECAUDO30", Value)
        End Set
    End Property

    Public Property RECAUDO60() As Decimal
        Get
            Return GetColumn("RECAUDO60")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RECAUDO60", Value)
        End Set
    End Property

    Public Property RECAUDO90() As Decimal
        Get
            Return GetColumn("RECAUDO90")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RECAUDO90", Value)
        End Set
    End Property

    Public Property SEXO() As String
        Get
            Return GetColumn("SEXO")
        End Get
        Set(ByVal Value As String)
            SetColumn("SEXO", Value)
        End Set
    End Property

    ''' <summary>
    ''' TELEFONOS is a single String column, not a list.
    ''' </summary>
    Public Property TELEFONOS() As String
        Get
            Return GetColumn("TELEFONOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("TELEFONOS", Value)
        End Set
    End Property

End Class
