''' <summary>
''' The DetallesControlTemperaturaInyectora table.
''' </summary>
Public Class DetallesControlTemperaturaInyectoraDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds to DetallesControlTemperaturaInyectora with Id as both the second argument and the
        ' only key column.
        MyBase.New("DetallesControlTemperaturaInyectora", "Id", New String() {"Id"})
        ' Reads Conectar.Conexion once; a value assigned to Conexion afterwards does not reach
        ' this instance.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Consecutivo is filterable alongside Id. It carries the same column name that keys
    ''' ControlTemperaturaInyectoraDAL, so detail rows can be selected by that value.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    ''' <summary>
    ''' Loads the row whose Id equals the argument and returns LoadByKeys' result.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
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

    Public Property Firma() As String
        Get
            Return GetColumn("Firma")
        End Get
        Set(ByVal Value As String)
            SetColumn("Firma", Value)
        End Set
    End Property

    ''' <summary>
    ''' Hora is declared as Date, so it holds a full date and time value rather than a time of day
    ''' alone.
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
    ''' Termocupla1 to Termocupla5 are five text columns. Readings are stored and returned as String
    ''' with no numeric conversion or limit check in this class.
    ''' </summary>
    Public Property Termocupla1() As String
        Get
            Return GetColumn("Termocupla1")
        End Get
        Set(ByVal Value As String)
            SetColumn("Termocupla1", Value)
        End Set
    End Property

    Public Property Termocupla2() As String
        Get
            Return GetColumn("Termocupla2")
        End Get
        Set(ByVal Value As String)
            SetColumn("Termocupla2", Value)
        End Set
    End Property

    Public Property Termocupla3() As String
        Get
            Return GetColumn("Termocupla3")
        End Get
        Set(ByVal Value As String)
            SetColumn("Termocupla3", Value)
        End Set
    End Property

    Public Property Termocupla4() As String
        Get
            Return GetColumn("Termocupla4")
        End Get
        Set(ByVal Value As String)
            SetColumn("Termocupla4", Value)
        End Set
    End Property

    Public Property Termocupla5() As String
        Get
            Return GetColumn("Termocupla5")
        End Get
        Set(ByVal Value As String)
            SetColumn("Termocupla5", Value)
        End Set
    End Property

End Class
