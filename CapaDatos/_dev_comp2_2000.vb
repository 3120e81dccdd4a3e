''' <summary>
''' The TBLDETALLESDEVOLUCIONCOMPRAS table.
''' </summary>
Public MustInherit Class _dev_comp2_2000
    Inherits SqlClientEntity

    ''' <summary>
    ''' The constructor is Protected on a MustInherit class, so only derived classes create
    ''' instances, each bound to TBLDETALLESDEVOLUCIONCOMPRAS.
    ''' </summary>
    Protected Sub New()
        ' This has the same layout as the purchase detail table: Id in the second slot and as the
        ' single key, with Numero as the filter.
        MyBase.New("TBLDETALLESDEVOLUCIONCOMPRAS", "Id", New String() {"Id"})
        ' Conectar.Conexion is read here when the derived object is built, after the base
        ' constructor.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The initializer runs right after MyBase.New, so the filter set is tracked before
    ''' ConnectionString is assigned.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Only Numero can be filtered, while Numeroentrada and Numeropedido have properties but no
        ''' Where entry.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' The parameter hides the Id property inside this function, so LoadByKeys receives the
    ''' argument as the single key value.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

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

    Public Property Ccostos() As String
        Get
            Return GetColumn("Ccostos")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ccostos", Value)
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

    Public Property Descuento() As Decimal
        Get
            Return GetColumn("Descuento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Descuento", Value)
        End Set
    End Property

    ''' <summary>
    ''' ENSAMBLADO is in capitals, as in TBLDETALLESCOMPRAS, and the getter and setter literal must
    ''' match this table's column.
    ''' </summary>
    Public Property ENSAMBLADO() As Integer
        Get
            Return GetColumn("ENSAMBLADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ENSAMBLADO", Value)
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

    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    ''' <summary>
    ''' Numeroentrada is a String column that has a property in this class but none in the purchase
    ''' or quotation detail classes.
    ''' </summary>
    Public Property Numeroentrada() As String
        Get
            Return GetColumn("Numeroentrada")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numeroentrada", Value)
        End Set
    End Property

    ''' <summary>
    ''' Numeropedido is another String column, set independently of Numero and Numeroentrada.
    ''' </summary>
    Public Property Numeropedido() As String
        Get
            Return GetColumn("Numeropedido")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numeropedido", Value)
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

    Public Property Tarifaiva() As Decimal
        Get
            Return GetColumn("Tarifaiva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Tarifaiva", Value)
        End Set
    End Property

    Public Property UNIDADMEDIDA() As String
        Get
            Return GetColumn("UNIDADMEDIDA")
        End Get
        Set(ByVal Value As String)
            SetColumn("UNIDADMEDIDA", Value)
        End Set
    End Property

    ''' <summary>
    ''' Valor is the last column property, and like every other one, its getter and setter must name
    ''' the same column literal.
    ''' </summary>
    Public Property Valor() As Decimal
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor", Value)
        End Set
    End Property

End Class
