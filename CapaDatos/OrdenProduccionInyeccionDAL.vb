''' <summary>
''' The OrdenProduccionInyeccion table.
''' </summary>
Public Class OrdenProduccionInyeccionDAL
    Inherits SqlClientEntity

    ''' <summary>
    ''' Binds the entity to the OrdenProduccionInyeccion table and names Consecutivo both as the
    ''' second base argument and as the only key column. The base constructor runs first, so
    ''' ConnectionString is set from Conectar.Conexion only after the base has finished its own
    ''' setup.
    ''' </summary>
    Public Sub New()
        MyBase.New("OrdenProduccionInyeccion", "Consecutivo", New String() {"Consecutivo"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Track receives one WhereColumns object per entity, so any filter set through
    ''' Where.Consecutivo belongs to this instance alone.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' The text given to Add must match the table's column name exactly. It is the same literal
        ''' the Consecutivo property below passes to GetColumn and SetColumn.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Nothing ties this constant to the literals in the Consecutivo accessors, so renaming the
        ''' column means changing all three by hand.
        ''' </summary>
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    ''' <summary>
    ''' Passes the one value to LoadByKeys, which lines up with the one-element key array given to
    ''' the base constructor. The Boolean it returns comes straight from LoadByKeys.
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

    ''' <summary>
    ''' The getter converts the stored value to Decimal on return, so the column must hold something
    ''' convertible to Decimal or the read throws.
    ''' </summary>
    Public Property CantidadProgramada() As Decimal
        Get
            Return GetColumn("CantidadProgramada")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("CantidadProgramada", Value)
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

    Public Property Ejecuta() As String
        Get
            Return GetColumn("Ejecuta")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ejecuta", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fecha, FechaDespachada and FechaEntregada each convert to Date on read. Nothing here checks
    ''' how the three dates are ordered against each other.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property FechaDespachada() As Date
        Get
            Return GetColumn("FechaDespachada")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaDespachada", Value)
        End Set
    End Property

    Public Property FechaEntregada() As Date
        Get
            Return GetColumn("FechaEntregada")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaEntregada", Value)
        End Set
    End Property

    Public Property LotePolicarbonato() As String
        Get
            Return GetColumn("LotePolicarbonato")
        End Get
        Set(ByVal Value As String)
            SetColumn("LotePolicarbonato", Value)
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

    Public Property Tipo() As String
        Get
            Return GetColumn("Tipo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Tipo", Value)
        End Set
    End Property

    ''' <summary>
    ''' UnidadesDespachadas and UnidadesFaltantes are separate columns. No code in this class keeps
    ''' them consistent with each other or with CantidadProgramada.
    ''' </summary>
    Public Property UnidadesDespachadas() As Decimal
        Get
            Return GetColumn("UnidadesDespachadas")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("UnidadesDespachadas", Value)
        End Set
    End Property

    Public Property UnidadesFaltantes() As Decimal
        Get
            Return GetColumn("UnidadesFaltantes")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("UnidadesFaltantes", Value)
        End Set
    End Property

End Class
