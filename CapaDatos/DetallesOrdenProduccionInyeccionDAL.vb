''' <summary>
''' The DetallesOrdenProduccionInyeccion table.
''' </summary>
Public Class DetallesOrdenProduccionInyeccionDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Id goes to the base as the identity column and as the only entry of the key columns
        ' array.
        MyBase.New("DetallesOrdenProduccionInyeccion", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Initialized before the constructor's ConnectionString line runs, since VB runs member
    ''' initializers right after MyBase.New.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Consecutivo is registered before Id because the Add calls run in declaration order as
        ''' WhereColumns is constructed.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    ''' <summary>
    ''' A single Integer suffices because the key array passed in New has one column.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Cantidad is typed Decimal, so fractional quantities such as 2.5 can be set without any
    ''' rounding in this property.
    ''' </summary>
    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
        End Set
    End Property

    Public Property Cedula() As String
        Get
            Return GetColumn("Cedula")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cedula", Value)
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

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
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

End Class
