''' <summary>
''' The TBLDETALLESLIQUIDACION table.
''' </summary>
Public Class TBLDETALLESLIQUIDACION
    Inherits SqlClientEntity

    ''' <summary>
    ''' The table name, "Id" and a single-entry key array go to the base class. This pairing lets
    ''' LoadByPrimaryKey take one value.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDETALLESLIQUIDACION", "Id", New String() {"Id"})
        ' Each instance reads the connection string from Conectar.Conexion at construction.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The initializer creates the two-column filter set after the base constructor has run and
    ''' registers it through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Where can filter on Numero and Referencia. Both Add literals match the mixed-case accessor
    ''' literals below.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
        Public ReadOnly Property Referencia As WhereParameter = Add("Referencia")
    End Class

    ''' <summary>
    ''' The one Id value matches the one key name. LoadByPrimaryKey(21) looks up the row with Id 21
    ''' and returns LoadByKeys' Boolean unchanged.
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

    Public Property Asignacion() As String
        Get
            Return GetColumn("Asignacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Asignacion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Cantidad and Cantidadliquidar are separate Decimal columns. Neither is computed from the
    ''' other here.
    ''' </summary>
    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
        End Set
    End Property

    Public Property Cantidadliquidar() As Decimal
        Get
            Return GetColumn("Cantidadliquidar")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidadliquidar", Value)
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

    ''' <summary>
    ''' Consumo and Consumosubtotal are stored independently. This class does not recompute the
    ''' subtotal when Consumo changes, so callers that set one must set the other themselves if the
    ''' two should agree.
    ''' </summary>
    Public Property Consumo() As Decimal
        Get
            Return GetColumn("Consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Consumo", Value)
        End Set
    End Property

    Public Property Consumosubtotal() As Decimal
        Get
            Return GetColumn("Consumosubtotal")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Consumosubtotal", Value)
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
    ''' Desperdicioproceso and Toleranciadesperdicio are plain Decimal columns. No comparison
    ''' between them is made in this class.
    ''' </summary>
    Public Property Desperdicioproceso() As Decimal
        Get
            Return GetColumn("Desperdicioproceso")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Desperdicioproceso", Value)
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

    ''' <summary>
    ''' Rollo is declared String in this class, while the ROLLO accessor in
    ''' TBLDETALLESENTRADASESPECIALES is Integer. Moving values between the two needs a conversion.
    ''' </summary>
    Public Property Rollo() As String
        Get
            Return GetColumn("Rollo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Rollo", Value)
        End Set
    End Property

    ''' <summary>
    ''' Sobranterollo and Telafaltante are separate Decimal columns. This class derives neither from
    ''' Cantidad or Consumo.
    ''' </summary>
    Public Property Sobranterollo() As Decimal
        Get
            Return GetColumn("Sobranterollo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Sobranterollo", Value)
        End Set
    End Property

    ''' <summary>
    ''' Subtotal, Subtotaltela and Valor hold whatever was last set or loaded. No sum is built from
    ''' the other amounts here.
    ''' </summary>
    Public Property Subtotal() As Decimal
        Get
            Return GetColumn("Subtotal")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Subtotal", Value)
        End Set
    End Property

    Public Property Subtotaltela() As Decimal
        Get
            Return GetColumn("Subtotaltela")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Subtotaltela", Value)
        End Set
    End Property

    Public Property Tela() As String
        Get
            Return GetColumn("Tela")
        End Get
        Set(ByVal Value As String)
            SetColumn("Tela", Value)
        End Set
    End Property

    Public Property Telafaltante() As Decimal
        Get
            Return GetColumn("Telafaltante")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Telafaltante", Value)
        End Set
    End Property

    Public Property Toleranciadesperdicio() As Decimal
        Get
            Return GetColumn("Toleranciadesperdicio")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Toleranciadesperdicio", Value)
        End Set
    End Property

    ''' <summary>
    ''' This literal is upper case, "UNIDADMEDIDA", unlike the mixed-case literals around it. It
    ''' must stay exactly as the table spells the column.
    ''' </summary>
    Public Property UNIDADMEDIDA() As String
        Get
            Return GetColumn("UNIDADMEDIDA")
        End Get
        Set(ByVal Value As String)
            SetColumn("UNIDADMEDIDA", Value)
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

End Class
