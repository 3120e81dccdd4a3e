''' <summary>
''' The OrdenesCompras table.
''' </summary>
Public Class OrdenesComprasDAL
    Inherits SqlClientEntity

    ''' <summary>
    ''' Binds to OrdenesCompras with Consecutivo as the single key, then sets ConnectionString from
    ''' Conectar.Conexion once the base constructor has returned.
    ''' </summary>
    Public Sub New()
        MyBase.New("OrdenesCompras", "Consecutivo", New String() {"Consecutivo"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only Consecutivo has a WhereParameter. Cliente, Fecha, Aprobo and Reviso cannot be filtered
    ''' through Where.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Must stay equal to the literal used by the Consecutivo property, because nothing links
        ''' the two.
        ''' </summary>
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    ''' <summary>
    ''' The single argument matches the single key column named in the constructor, so LoadByKeys
    ''' receives exactly one value.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        Return LoadByKeys(Consecutivo)
    End Function

    Public Property Aprobo() As String
        Get
            Return GetColumn("Aprobo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Aprobo", Value)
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

    ''' <summary>
    ''' The read converts the stored value to Date, so the column must hold something convertible to
    ''' Date.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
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

End Class
