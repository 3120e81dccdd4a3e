''' <summary>
''' The TBLDEVOLUCIONVENTAS table.
''' </summary>
Public Class TBLDEVOLUCIONVENTAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Passes Nothing as the second argument and uses the String column "Numero" as the single key,
    ''' the same arrangement as TBLDEVOLUCIONCOMPRAS.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDEVOLUCIONVENTAS", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' One WhereColumns per instance, built at construction and passed through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Filters are declared on Nit and Numero, both String properties below.
        ''' </summary>
        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Accepts the key as a String to match "Numero", hands it to LoadByKeys unchanged and returns
    ''' its Boolean.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    Public Property Anticipoiva() As Decimal
        Get
            Return GetColumn("Anticipoiva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Anticipoiva", Value)
        End Set
    End Property

    ''' <summary>
    ''' Anulado and Espera are Integer columns, set and tested as numbers.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Bodega() As String
        Get
            Return GetColumn("Bodega")
        End Get
        Set(ByVal Value As String)
            SetColumn("Bodega", Value)
        End Set
    End Property

    Public Property CLAVEUSUARIO() As String
        Get
            Return GetColumn("CLAVEUSUARIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLAVEUSUARIO", Value)
        End Set
    End Property

    Public Property Codigoretencion() As String
        Get
            Return GetColumn("Codigoretencion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Codigoretencion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Descuento, Iva, Retefuente, Retencionica, Anticipoiva and Valor are Decimal and held
    ''' separately. None of them is recalculated here when another changes.
    ''' </summary>
    Public Property Descuento() As Decimal
        Get
            Return GetColumn("Descuento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Descuento", Value)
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

    ''' <summary>
    ''' FECHACREACION and Fecha are independent Date columns that only callers assign.
    ''' </summary>
    Public Property FECHACREACION() As Date
        Get
            Return GetColumn("FECHACREACION")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHACREACION", Value)
        End Set
    End Property

    Public Property Factura() As String
        Get
            Return GetColumn("Factura")
        End Get
        Set(ByVal Value As String)
            SetColumn("Factura", Value)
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

    Public Property Iva() As Decimal
        Get
            Return GetColumn("Iva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Iva", Value)
        End Set
    End Property

    ''' <summary>
    ''' Mes is text, so "03" and "3" count as different months.
    ''' </summary>
    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
        End Set
    End Property

    Public Property NUM_DOC_ESPERA() As String
        Get
            Return GetColumn("NUM_DOC_ESPERA")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUM_DOC_ESPERA", Value)
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    ''' <summary>
    ''' Nocartera is an Integer column, compared by numeric value like Anulado and Espera.
    ''' </summary>
    Public Property Nocartera() As Integer
        Get
            Return GetColumn("Nocartera")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Nocartera", Value)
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

    Public Property Retefuente() As Decimal
        Get
            Return GetColumn("Retefuente")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Retefuente", Value)
        End Set
    End Property

    Public Property Retencionica() As Decimal
        Get
            Return GetColumn("Retencionica")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Retencionica", Value)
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
    ''' Vendedor and ZONA are String columns that are not among the Where filters.
    ''' </summary>
    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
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

    ''' <summary>
    ''' This is the only accessor for TRASLADO_PYG in this class, and it is String-typed. "" or
    ''' Nothing is stored as Nothing (VB's = treats them as equal); any other input goes to
    ''' SetColumn as the string itself, so "1" is handed over as the text "1", not the integer 1.
    ''' </summary>
    Public Property s_TRASLADO_PYG() As String
        Get
            ' CStr turns whatever GetColumn returns into text, so a stored number 1 is read back
            ' as "1".
            Return CStr(GetColumn("TRASLADO_PYG"))
        End Get
        Set(ByVal Value As String)
            SetColumn("TRASLADO_PYG", If(Value = "", Nothing, Value))
        End Set
    End Property

End Class
