''' <summary>
''' The TBLLIQUIDACIONCONFECCIONDETALLES table.
''' </summary>
Public Class TBLLIQUIDACIONCONFECCIONDETALLES
    Inherits SqlClientEntity

    Public Sub New()
        ' Id is passed both as the second constructor argument and as the single key column.
        ' LoadByPrimaryKey takes it as an Integer, unlike the String keys of the header tables.
        MyBase.New("TBLLIQUIDACIONCONFECCIONDETALLES", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where offers Numero and Referencia for looking up detail rows. The key Id is not added as a
    ''' filter.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Numero has the same name as the key column of TBLLIQUIDACIONCONFECCION, so filtering on
        ''' it selects the detail rows that carry that same number.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
        Public ReadOnly Property Referencia As WhereParameter = Add("Referencia")
    End Class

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
    ''' Cantidad and Cantidadentregada are separate Decimals, and nothing here checks one against
    ''' the other.
    ''' </summary>
    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
        End Set
    End Property

    Public Property Cantidadentregada() As Decimal
        Get
            Return GetColumn("Cantidadentregada")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidadentregada", Value)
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
    ''' Costotalproceso is stored as given; this class does not derive it from Cantidad or Valor.
    ''' </summary>
    Public Property Costotalproceso() As Decimal
        Get
            Return GetColumn("Costotalproceso")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Costotalproceso", Value)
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
    ''' Id can be set like any column, even though it is also the key that LoadByPrimaryKey uses.
    ''' </summary>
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
    ''' Subtotal is its own column and is never computed here from Cantidad and Valor. For example,
    ''' Cantidad 3 with Valor 2.50 leaves Subtotal at whatever was last assigned, not 7.50.
    ''' </summary>
    Public Property Subtotal() As Decimal
        Get
            Return GetColumn("Subtotal")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Subtotal", Value)
        End Set
    End Property

    ''' <summary>
    ''' UNIDADMEDIDA is free text, and the setter does no check against a list of units.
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
