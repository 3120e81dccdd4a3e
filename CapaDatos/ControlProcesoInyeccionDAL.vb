''' <summary>
''' The ControlProcesoInyeccion table.
''' </summary>
Public Class ControlProcesoInyeccionDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Points the instance at ControlProcesoInyeccion, with Consecutivo as its only key column,
        ' so LoadByPrimaryKey needs just one value.
        MyBase.New("ControlProcesoInyeccion", "Consecutivo", New String() {"Consecutivo"})
        ' The connection string is fixed at construction from Conectar.Conexion, which falls back
        ' to the MiConnectionString configuration entry while unset.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only Consecutivo can be used in a filter; lot, order, operator and date columns have no
    ''' WhereParameter.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' The sole constant is the key column; the remaining column names live only in the
        ''' property literals.
        ''' </summary>
        Public Const Consecutivo As String = "Consecutivo"
    End Class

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

    Public Property Consecutivo() As Integer
        Get
            Return GetColumn("Consecutivo")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Consecutivo", Value)
        End Set
    End Property

    ''' <summary>
    ''' FechaFinal and FechaInicio are separate Date columns with no ordering rule kept by this
    ''' class.
    ''' </summary>
    Public Property FechaFinal() As Date
        Get
            Return GetColumn("FechaFinal")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaFinal", Value)
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            Return GetColumn("FechaInicio")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaInicio", Value)
        End Set
    End Property

    ''' <summary>
    ''' NumeroLotePolicarbonato and NumeroOrden are text despite their names, so values are compared
    ''' and stored as strings, not numbers.
    ''' </summary>
    Public Property NumeroLotePolicarbonato() As String
        Get
            Return GetColumn("NumeroLotePolicarbonato")
        End Get
        Set(ByVal Value As String)
            SetColumn("NumeroLotePolicarbonato", Value)
        End Set
    End Property

    Public Property NumeroOrden() As String
        Get
            Return GetColumn("NumeroOrden")
        End Get
        Set(ByVal Value As String)
            SetColumn("NumeroOrden", Value)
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

    Public Property Operario() As String
        Get
            Return GetColumn("Operario")
        End Get
        Set(ByVal Value As String)
            SetColumn("Operario", Value)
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

    Public Property Tipo() As String
        Get
            Return GetColumn("Tipo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Tipo", Value)
        End Set
    End Property

    ''' <summary>
    ''' Decimal keeps fractional unit counts exactly instead of truncating them.
    ''' </summary>
    Public Property Unidades() As Decimal
        Get
            Return GetColumn("Unidades")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Unidades", Value)
        End Set
    End Property

End Class
