''' <summary>
''' The OrdenProduccionEnsamble table.
''' </summary>
Public Class OrdenProduccionEnsambleDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Consecutivo is the identity column and the only key column of OrdenProduccionEnsamble,
        ' while NumeroOrden is a plain String column.
        MyBase.New("OrdenProduccionEnsamble", "Consecutivo", New String() {"Consecutivo"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Built as part of construction, right after MyBase.New and before ConnectionString is
    ''' assigned, then handed to Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Consecutivo is the single column registered for filtering through Where.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Named constant for the key column, for places that need a compile-time string.
        ''' </summary>
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        ' Forwards one Consecutivo value to LoadByKeys, matching the one-entry key array, and
        ' returns its Boolean as is.
        Return LoadByKeys(Consecutivo)
    End Function

    ''' <summary>
    ''' Aprobo and Reviso are String columns with no validation in these accessors.
    ''' </summary>
    Public Property Aprobo() As String
        Get
            Return GetColumn("Aprobo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Aprobo", Value)
        End Set
    End Property

    Public Property Caracteristica() As String
        Get
            Return GetColumn("Caracteristica")
        End Get
        Set(ByVal Value As String)
            SetColumn("Caracteristica", Value)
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

    Public Property Consecutivo() As Integer
        Get
            Return GetColumn("Consecutivo")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Consecutivo", Value)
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

    ''' <summary>
    ''' Despachado is a String, separate from the Decimal UnidadesDespachadas below, and these
    ''' properties do not keep the two in step.
    ''' </summary>
    Public Property Despachado() As String
        Get
            Return GetColumn("Despachado")
        End Get
        Set(ByVal Value As String)
            SetColumn("Despachado", Value)
        End Set
    End Property

    Public Property Elemento() As String
        Get
            Return GetColumn("Elemento")
        End Get
        Set(ByVal Value As String)
            SetColumn("Elemento", Value)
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
    ''' FechaEntrega is typed String, not Date, so a delivery date set here is passed to SetColumn
    ''' as whatever text the caller gives, with no date parsing in this property.
    ''' </summary>
    Public Property FechaEntrega() As String
        Get
            Return GetColumn("FechaEntrega")
        End Get
        Set(ByVal Value As String)
            SetColumn("FechaEntrega", Value)
        End Set
    End Property

    ''' <summary>
    ''' LoteCable, LoteLaton and LotePolicarbonato are typed Date, so each value assigned here is a
    ''' full VB Date with a time part.
    ''' </summary>
    Public Property LoteCable() As Date
        Get
            Return GetColumn("LoteCable")
        End Get
        Set(ByVal Value As Date)
            SetColumn("LoteCable", Value)
        End Set
    End Property

    Public Property LoteLaton() As Date
        Get
            Return GetColumn("LoteLaton")
        End Get
        Set(ByVal Value As Date)
            SetColumn("LoteLaton", Value)
        End Set
    End Property

    Public Property LotePolicarbonato() As Date
        Get
            Return GetColumn("LotePolicarbonato")
        End Get
        Set(ByVal Value As Date)
            SetColumn("LotePolicarbonato", Value)
        End Set
    End Property

    ''' <summary>
    ''' Mrp is used in both accessors exactly as the column name spells it.
    ''' </summary>
    Public Property Mrp() As String
        Get
            Return GetColumn("Mrp")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mrp", Value)
        End Set
    End Property

    ''' <summary>
    ''' NumeroOrden is held as a String, so comparing two values in VB orders them as text, where
    ''' "10" comes before "9".
    ''' </summary>
    Public Property NumeroOrden() As String
        Get
            Return GetColumn("NumeroOrden")
        End Get
        Set(ByVal Value As String)
            SetColumn("NumeroOrden", Value)
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return GetColumn("Observaciones")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observaciones", Value)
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

    Public Property Reviso() As String
        Get
            Return GetColumn("Reviso")
        End Get
        Set(ByVal Value As String)
            SetColumn("Reviso", Value)
        End Set
    End Property

    ''' <summary>
    ''' Unidades, UnidadesDespachadas and UnidadesFaltantes are independent Decimal columns: setting
    ''' Unidades to 100 and UnidadesDespachadas to 40 leaves UnidadesFaltantes untouched by these
    ''' properties, so a caller who wants 60 there has to assign it.
    ''' </summary>
    Public Property Unidades() As Decimal
        Get
            Return GetColumn("Unidades")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Unidades", Value)
        End Set
    End Property

    Public Property UnidadesDespachadas() As Decimal
        Get
            Return GetColumn("UnidadesDespachadas")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("UnidadesDespachadas", Value)
        End Set
    End Property

    Public Property UnidadesFaltantes() As Decimal
        Get
            Return GetColumn("UnidadesFaltantes")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("UnidadesFaltantes", Value)
        End Set
    End Property

    ''' <summary>
    ''' VerificarColor, VerificarEncaje, VerificarFijacion and VerificarLargo are four String
    ''' columns, and any value set is passed to SetColumn as text, with no restriction to a fixed
    ''' set of answers here.
    ''' </summary>
    Public Property VerificarColor() As String
        Get
            Return GetColumn("VerificarColor")
        End Get
        Set(ByVal Value As String)
            SetColumn("VerificarColor", Value)
        End Set
    End Property

    Public Property VerificarEncaje() As String
        Get
            Return GetColumn("VerificarEncaje")
        End Get
        Set(ByVal Value As String)
            SetColumn("VerificarEncaje", Value)
        End Set
    End Property

    Public Property VerificarFijacion() As String
        Get
            Return GetColumn("VerificarFijacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("VerificarFijacion", Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter of VerificarLargo both use the literal "VerificarLargo", so renaming
    ''' the column requires editing both.
    ''' </summary>
    Public Property VerificarLargo() As String
        Get
            Return GetColumn("VerificarLargo")
        End Get
        Set(ByVal Value As String)
            SetColumn("VerificarLargo", Value)
        End Set
    End Property

End Class
