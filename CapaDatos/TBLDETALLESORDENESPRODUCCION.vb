''' <summary>
''' The TBLDETALLESORDENESPRODUCCION table.
''' </summary>
Public Class TBLDETALLESORDENESPRODUCCION
    Inherits SqlClientEntity

    Public Sub New()
        ' The base receives the table name, "Id", and a one-entry key array. That single entry is
        ' why LoadByPrimaryKey passes exactly one value to LoadByKeys.
        MyBase.New("TBLDETALLESORDENESPRODUCCION", "Id", New String() {"Id"})
        ' Conectar.Conexion is read once per instance. This runs after the Where initializer,
        ' which VB executes right after MyBase.New.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The WhereColumns instance is built per entity and handed to Track before being stored. It
    ''' stays fixed because the property is read-only.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Only Numero and Referencia can be filtered through this class. Each Add name must match
        ''' the string used by the property of the same name.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
        ''' <summary>
        ''' Referencia's filter name must stay identical to the "Referencia" string that the
        ''' Referencia property uses.
        ''' </summary>
        Public ReadOnly Property Referencia As WhereParameter = Add("Referencia")
    End Class

    ''' <summary>
    ''' A call such as LoadByPrimaryKey(9) sends 9 as the only key value, for Id. It returns
    ''' LoadByKeys' Boolean as is.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Altura, Area and Base are each stored in their own column. None is computed from the others
    ''' here, so a caller that changes one must update any related value itself.
    ''' </summary>
    Public Property Altura() As Decimal
        Get
            Return GetColumn("Altura")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Altura", Value)
        End Set
    End Property

    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Area() As Decimal
        Get
            Return GetColumn("Area")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Area", Value)
        End Set
    End Property

    Public Property Aumento() As Decimal
        Get
            Return GetColumn("Aumento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Aumento", Value)
        End Set
    End Property

    Public Property Base() As Decimal
        Get
            Return GetColumn("Base")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Base", Value)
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

    Public Property DOLARES() As Decimal
        Get
            Return GetColumn("DOLARES")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DOLARES", Value)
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
    ''' Dext and Dint are independent Decimal columns. No code here compares them or derives one
    ''' from the other.
    ''' </summary>
    Public Property Dext() As Decimal
        Get
            Return GetColumn("Dext")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Dext", Value)
        End Set
    End Property

    Public Property Dint() As Decimal
        Get
            Return GetColumn("Dint")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Dint", Value)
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

    Public Property Factor() As Decimal
        Get
            Return GetColumn("Factor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Factor", Value)
        End Set
    End Property

    Public Property Figura() As String
        Get
            Return GetColumn("Figura")
        End Get
        Set(ByVal Value As String)
            SetColumn("Figura", Value)
        End Set
    End Property

    ''' <summary>
    ''' Id is the key column passed to the base constructor, and LoadByPrimaryKey supplies its
    ''' value.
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

    ''' <summary>
    ''' Orden is a plain Integer column. This class sets no range and enforces no ordering on it.
    ''' </summary>
    Public Property Orden() As Integer
        Get
            Return GetColumn("Orden")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Orden", Value)
        End Set
    End Property

    ''' <summary>
    ''' Padre is stored as an ordinary Integer. Nothing here checks that it matches the Id of
    ''' another row.
    ''' </summary>
    Public Property Padre() As Integer
        Get
            Return GetColumn("Padre")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Padre", Value)
        End Set
    End Property

    ''' <summary>
    ''' Peso, Pesointerior and Pesounitario are three separate stored columns. No property
    ''' multiplies or adds them, so their agreement depends entirely on what callers write.
    ''' </summary>
    Public Property Peso() As Decimal
        Get
            Return GetColumn("Peso")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Peso", Value)
        End Set
    End Property

    Public Property Pesointerior() As Decimal
        Get
            Return GetColumn("Pesointerior")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Pesointerior", Value)
        End Set
    End Property

    Public Property Pesounitario() As Decimal
        Get
            Return GetColumn("Pesounitario")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Pesounitario", Value)
        End Set
    End Property

    Public Property Propietario() As String
        Get
            Return GetColumn("Propietario")
        End Get
        Set(ByVal Value As String)
            SetColumn("Propietario", Value)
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
    ''' Subtotal, Subtotalnuevo and Subtotalunitario are each read and written directly. None of
    ''' them is recalculated when Cantidad, Valor, Factor, Aumento or Descuento change.
    ''' </summary>
    Public Property Subtotal() As Decimal
        Get
            Return GetColumn("Subtotal")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Subtotal", Value)
        End Set
    End Property

    Public Property Subtotalnuevo() As Decimal
        Get
            Return GetColumn("Subtotalnuevo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Subtotalnuevo", Value)
        End Set
    End Property

    Public Property Subtotalunitario() As Decimal
        Get
            Return GetColumn("Subtotalunitario")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Subtotalunitario", Value)
        End Set
    End Property

    ''' <summary>
    ''' Tarifaiva is kept as a stored Decimal. No tax amount is derived from it anywhere in this
    ''' class.
    ''' </summary>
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
    ''' Valor is a stored column like the rest. Setting it does not update Subtotal or any other
    ''' property.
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
