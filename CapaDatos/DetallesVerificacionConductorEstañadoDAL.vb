''' <summary>
''' The DetallesVerificacionConductorEstanado table.
''' </summary>
Public Class DetallesVerificacionConductorEstañadoDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' The table name is spelled Estanado, without the ñ used in the class name, so searches
        ' for the table must use that spelling.
        MyBase.New("DetallesVerificacionConductorEstanado", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The filter set is built and passed to Track right after MyBase.New, before ConnectionString
    ''' is assigned.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Consecutivo and Id are the two columns registered for filtering, in that order.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        ' Id is the single key column named in New, so one Integer is enough for LoadByKeys.
        Return LoadByKeys(Id)
    End Function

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

    ''' <summary>
    ''' Hora is typed Date, the same type as Fecha, so in VB each one carries both a date part and a
    ''' time part.
    ''' </summary>
    Public Property Hora() As Date
        Get
            Return GetColumn("Hora")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Hora", Value)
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

    ''' <summary>
    ''' Punta1D, Punta1L, Punta2D and Punta2L are four String columns that differ only by the digit
    ''' and the final letter, and each accessor must use its own literal or it would read or write
    ''' another column.
    ''' </summary>
    Public Property Punta1D() As String
        Get
            Return GetColumn("Punta1D")
        End Get
        Set(ByVal Value As String)
            SetColumn("Punta1D", Value)
        End Set
    End Property

    Public Property Punta1L() As String
        Get
            Return GetColumn("Punta1L")
        End Get
        Set(ByVal Value As String)
            SetColumn("Punta1L", Value)
        End Set
    End Property

    Public Property Punta2D() As String
        Get
            Return GetColumn("Punta2D")
        End Get
        Set(ByVal Value As String)
            SetColumn("Punta2D", Value)
        End Set
    End Property

    Public Property Punta2L() As String
        Get
            Return GetColumn("Punta2L")
        End Get
        Set(ByVal Value As String)
            SetColumn("Punta2L", Value)
        End Set
    End Property

    Public Property Responsable() As String
        Get
            Return GetColumn("Responsable")
        End Get
        Set(ByVal Value As String)
            SetColumn("Responsable", Value)
        End Set
    End Property

End Class
