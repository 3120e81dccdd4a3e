''' <summary>
''' The DetallesPeticionesQuejasReclamos table.
''' </summary>
Public Class DetallesPeticionesQuejasReclamosDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Registers the DetallesPeticionesQuejasReclamos table with Id as the identity and sole
        ' key column, which LoadByPrimaryKey relies on.
        MyBase.New("DetallesPeticionesQuejasReclamos", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Created and passed to Track as part of construction, ahead of the ConnectionString
    ''' assignment below.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Consecutivo and Id are the filterable columns, and the compiler does not check these
        ''' strings against the table.
        ''' </summary>
        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        ' One Integer fills the one-column key array given in New.
        Return LoadByKeys(Id)
    End Function

    Public Property Cargo() As String
        Get
            Return GetColumn("Cargo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cargo", Value)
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
    ''' FuentePQR, Cargo and Nombre are free String columns, and these properties apply no length or
    ''' format limit to them.
    ''' </summary>
    Public Property FuentePQR() As String
        Get
            Return GetColumn("FuentePQR")
        End Get
        Set(ByVal Value As String)
            SetColumn("FuentePQR", Value)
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

    Public Property Nombre() As String
        Get
            Return GetColumn("Nombre")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre", Value)
        End Set
    End Property

End Class
