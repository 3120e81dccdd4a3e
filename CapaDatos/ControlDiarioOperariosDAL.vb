''' <summary>
''' The ControlDiarioOperarios table.
''' </summary>
Public Class ControlDiarioOperariosDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds to ControlDiarioOperarios with Consecutivo as the sole key column; the one-element
        ' array matches the single argument of LoadByPrimaryKey.
        MyBase.New("ControlDiarioOperarios", "Consecutivo", New String() {"Consecutivo"})
        ' Reads Conectar.Conexion now. When that is empty, the MiConnectionString configuration
        ' entry is used, and a missing entry makes construction throw.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Filters exist only for Consecutivo, even though the table also has Codigo, Empleado, Orden
    ''' and the time columns.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    Public Class ColumnNames
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    ''' <summary>
    ''' Returns LoadByKeys' answer for the given Consecutivo.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        Return LoadByKeys(Consecutivo)
    End Function

    ''' <summary>
    ''' Codigo is kept as text here; this class does not tie it to CodigosOperacionesDAL or any
    ''' other table.
    ''' </summary>
    Public Property Codigo() As String
        Get
            Return GetColumn("Codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Codigo", Value)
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

    Public Property Empleado() As String
        Get
            Return GetColumn("Empleado")
        End Get
        Set(ByVal Value As String)
            SetColumn("Empleado", Value)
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
    ''' HoraFin and HoraInicio are full Date values written independently. This class enforces no
    ''' order between them, so any start-before-end check belongs to callers.
    ''' </summary>
    Public Property HoraFin() As Date
        Get
            Return GetColumn("HoraFin")
        End Get
        Set(ByVal Value As Date)
            SetColumn("HoraFin", Value)
        End Set
    End Property

    Public Property HoraInicio() As Date
        Get
            Return GetColumn("HoraInicio")
        End Get
        Set(ByVal Value As Date)
            SetColumn("HoraInicio", Value)
        End Set
    End Property

    ''' <summary>
    ''' Orden is stored as String, so leading zeros or letters in an order number are preserved.
    ''' </summary>
    Public Property Orden() As String
        Get
            Return GetColumn("Orden")
        End Get
        Set(ByVal Value As String)
            SetColumn("Orden", Value)
        End Set
    End Property

    Public Property OtrasActividades() As String
        Get
            Return GetColumn("OtrasActividades")
        End Get
        Set(ByVal Value As String)
            SetColumn("OtrasActividades", Value)
        End Set
    End Property

End Class
