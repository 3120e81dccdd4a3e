''' <summary>
''' The DetallesCotizacionesClientes table.
''' </summary>
Public Class DetallesCotizacionesClientesDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds the entity to the DetallesCotizacionesClientes table, with Id passed both as the
        ' identity column and as the sole key column, so LoadByPrimaryKey needs exactly one value.
        MyBase.New("DetallesCotizacionesClientes", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' This initializer runs right after MyBase.New and before ConnectionString is set, so Track
    ''' receives the filter set before any connection string is assigned.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Each Add call runs in declaration order when WhereColumns is built, and the compiler
        ''' cannot check these strings against the table's column names.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    ''' <summary>
    ''' Hands the one Id to LoadByKeys, matching the one-entry key array given to the base
    ''' constructor, and returns its result unchanged.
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

    Public Property Descripcion() As String
        Get
            Return GetColumn("Descripcion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Descripcion", Value)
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

    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
        End Set
    End Property

    Public Property Semestre1() As Decimal
        Get
            Return GetColumn("Semestre1")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Semestre1", Value)
        End Set
    End Property

    Public Property Semestre2() As Decimal
        Get
            Return GetColumn("Semestre2")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Semestre2", Value)
        End Set
    End Property

End Class
