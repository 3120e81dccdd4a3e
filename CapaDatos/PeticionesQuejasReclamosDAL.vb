''' <summary>
''' The PeticionesQuejasReclamos table.
''' </summary>
Public Class PeticionesQuejasReclamosDAL
    Inherits SqlClientEntity

    ''' <summary>
    ''' Same setup as the other tables keyed on Consecutivo: the table name, Consecutivo as the
    ''' second argument and as the only key, then the connection string once the base is built.
    ''' </summary>
    Public Sub New()
        MyBase.New("PeticionesQuejasReclamos", "Consecutivo", New String() {"Consecutivo"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Consecutivo is the only column with a WhereParameter here. Cliente, Responsable, Fecha and
    ''' the rest have none, so filtering on them cannot go through this Where object.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Keep this value equal to the "Consecutivo" literal in the property accessors.
        ''' </summary>
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    ''' <summary>
    ''' Loads one row through LoadByKeys using the single key declared in the constructor, and
    ''' returns LoadByKeys' Boolean result unchanged.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        Return LoadByKeys(Consecutivo)
    End Function

    Public Property AccionCorrectiva() As String
        Get
            Return GetColumn("AccionCorrectiva")
        End Get
        Set(ByVal Value As String)
            SetColumn("AccionCorrectiva", Value)
        End Set
    End Property

    Public Property Aprobo() As String
        Get
            Return GetColumn("Aprobo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Aprobo", Value)
        End Set
    End Property

    ''' <summary>
    ''' Calificacion is held as a String, so any comparison or sorting on it works on text unless
    ''' the caller converts it first.
    ''' </summary>
    Public Property Calificacion() As String
        Get
            Return GetColumn("Calificacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Calificacion", Value)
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

    Public Property DescripcionCaso() As String
        Get
            Return GetColumn("DescripcionCaso")
        End Get
        Set(ByVal Value As String)
            SetColumn("DescripcionCaso", Value)
        End Set
    End Property

    Public Property DescripcionProceso() As String
        Get
            Return GetColumn("DescripcionProceso")
        End Get
        Set(ByVal Value As String)
            SetColumn("DescripcionProceso", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fecha and FechaSolucion are separate Date columns, and each converts on read. No code here
    ''' requires FechaSolucion to fall on or after Fecha.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property FechaSolucion() As Date
        Get
            Return GetColumn("FechaSolucion")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaSolucion", Value)
        End Set
    End Property

    Public Property MedioRealizoSolicitud() As String
        Get
            Return GetColumn("MedioRealizoSolicitud")
        End Get
        Set(ByVal Value As String)
            SetColumn("MedioRealizoSolicitud", Value)
        End Set
    End Property

    Public Property Remitido() As String
        Get
            Return GetColumn("Remitido")
        End Get
        Set(ByVal Value As String)
            SetColumn("Remitido", Value)
        End Set
    End Property

    ''' <summary>
    ''' The literal RepuestaySolucion is the column name passed to both GetColumn and SetColumn, so
    ''' it must stay identical in both accessors and in the table.
    ''' </summary>
    Public Property RepuestaySolucion() As String
        Get
            Return GetColumn("RepuestaySolucion")
        End Get
        Set(ByVal Value As String)
            SetColumn("RepuestaySolucion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Responsable, Remitido, Aprobo and Reviso are independent text columns. The class sets no
    ''' rule linking them.
    ''' </summary>
    Public Property Responsable() As String
        Get
            Return GetColumn("Responsable")
        End Get
        Set(ByVal Value As String)
            SetColumn("Responsable", Value)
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
