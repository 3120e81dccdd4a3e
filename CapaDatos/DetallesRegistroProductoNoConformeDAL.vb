''' <summary>
''' The DetallesRegistroProductoNoConforme table.
''' </summary>
Public Class DetallesRegistroProductoNoConformeDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Hands the base the DetallesRegistroProductoNoConforme table, with Id as the identity
        ' column and the only key column.
        MyBase.New("DetallesRegistroProductoNoConforme", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Initialized during construction, after MyBase.New and before the ConnectionString
    ''' assignment, then registered through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Both Consecutivo and Id can be filtered through Where, and they are added in this order
        ''' when WhereColumns is created.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Only the key column has a named constant, while the other column names appear as string
        ''' literals in the properties below.
        ''' </summary>
        Public Const Id As String = "Id"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        ' Forwards the single Id key to LoadByKeys and returns its Boolean as is.
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Cantidad is Decimal, so partial quantities such as 0.75 reach SetColumn without rounding
    ''' here.
    ''' </summary>
    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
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
    ''' Disposicion, Proceso, Persona, Descripcion and Observaciones are String columns with no
    ''' validation in these properties, so any checks must happen in calling code.
    ''' </summary>
    Public Property Disposicion() As String
        Get
            Return GetColumn("Disposicion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Disposicion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fecha is typed Date, and each property here passes its literal column name, so renaming a
    ''' column needs the matching string edited in both accessors.
    ''' </summary>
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

    Public Property Observaciones() As String
        Get
            Return GetColumn("Observaciones")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observaciones", Value)
        End Set
    End Property

    Public Property Persona() As String
        Get
            Return GetColumn("Persona")
        End Get
        Set(ByVal Value As String)
            SetColumn("Persona", Value)
        End Set
    End Property

    Public Property Proceso() As String
        Get
            Return GetColumn("Proceso")
        End Get
        Set(ByVal Value As String)
            SetColumn("Proceso", Value)
        End Set
    End Property

End Class
