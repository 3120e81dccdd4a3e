''' <summary>
''' The AccionesPreventivasCorrectivas table.
''' </summary>
Public Class AccionesPreventivasCorrectivasDAL
    Inherits SqlClientEntity

    ''' <summary>
    ''' Each new instance is bound to the AccionesPreventivasCorrectivas table, with Consecutivo as
    ''' its only key column, and takes its connection string from Conectar at the moment it is
    ''' built.
    ''' </summary>
    Public Sub New()
        ' The key array holds one name, which is why LoadByPrimaryKey passes exactly one value to
        ' LoadByKeys; the second argument names Consecutivo as well.
        MyBase.New("AccionesPreventivasCorrectivas", "Consecutivo", New String() {"Consecutivo"})
        ' Conexion is read once, here. While nothing has set it (null or empty), it returns the
        ' MiConnectionString entry from the application configuration. Setting Conectar.Conexion
        ' later does not change instances already built, and if that configuration entry is
        ' absent, this line throws a NullReferenceException.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Created once per instance through Track. It offers only Consecutivo, so no other column of
    ''' this table can be filtered through Where.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    ''' <summary>
    ''' Holds only the key column name; every other column is named by the string literal inside its
    ''' own property.
    ''' </summary>
    Public Class ColumnNames
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    ''' <summary>
    ''' Returns whatever LoadByKeys reports for the single Consecutivo value given.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        Return LoadByKeys(Consecutivo)
    End Function

    ''' <summary>
    ''' Every property below reads and writes through GetColumn and SetColumn using a literal that
    ''' must match the database column name exactly. The getter relies on VB converting the stored
    ''' value to the declared type.
    ''' </summary>
    Public Property AccionCorrectivaPreventiva() As String
        Get
            Return GetColumn("AccionCorrectivaPreventiva")
        End Get
        Set(ByVal Value As String)
            SetColumn("AccionCorrectivaPreventiva", Value)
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

    Public Property Correccion() As String
        Get
            Return GetColumn("Correccion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Correccion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Declared as Integer, not Boolean, so callers set and compare numbers here.
    ''' </summary>
    Public Property Eficaz() As Integer
        Get
            Return GetColumn("Eficaz")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Eficaz", Value)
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

    Public Property ExplicacionCausa() As String
        Get
            Return GetColumn("ExplicacionCausa")
        End Get
        Set(ByVal Value As String)
            SetColumn("ExplicacionCausa", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fecha and FechaEjecucion are independent Date columns; nothing in this class keeps one
    ''' before the other.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property FechaEjecucion() As Date
        Get
            Return GetColumn("FechaEjecucion")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaEjecucion", Value)
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return GetColumn("Observacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observacion", Value)
        End Set
    End Property

    Public Property ProblemaReal() As String
        Get
            Return GetColumn("ProblemaReal")
        End Get
        Set(ByVal Value As String)
            SetColumn("ProblemaReal", Value)
        End Set
    End Property

    Public Property TipoAccion() As String
        Get
            Return GetColumn("TipoAccion")
        End Get
        Set(ByVal Value As String)
            SetColumn("TipoAccion", Value)
        End Set
    End Property

    Public Property TipoCausa() As String
        Get
            Return GetColumn("TipoCausa")
        End Get
        Set(ByVal Value As String)
            SetColumn("TipoCausa", Value)
        End Set
    End Property

End Class
