''' <summary>
''' The TBLPROCESOSPRODUCCION table.
''' </summary>
Public Class TBLPROCESOSPRODUCCION
    Inherits SqlClientEntity

    Public Sub New()
        ' CODIGO is the single text key. NOMBRE is the only other column with a Where filter.
        MyBase.New("TBLPROCESOSPRODUCCION", Nothing, New String() {"CODIGO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Built per instance, so a filter set on CODIGO or NOMBRE stays on this object.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
    End Class

    ''' <summary>
    ''' The constants use the same upper-case spelling as the properties and the Where columns.
    ''' </summary>
    Public Class ColumnNames
        Public Const CODIGO As String = "CODIGO"
        Public Const NOMBRE As String = "NOMBRE"
    End Class

    Public Function LoadByPrimaryKey(ByVal CODIGO As String) As Boolean
        ' CODIGO is passed as the value of the one key column.
        Return LoadByKeys(CODIGO)
    End Function

    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    Public Property CODIGO() As String
        Get
            Return GetColumn("CODIGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO", Value)
        End Set
    End Property

    Public Property NOMBRE() As String
        Get
            Return GetColumn("NOMBRE")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE", Value)
        End Set
    End Property

    ''' <summary>
    ''' ORDEN is a plain Integer column. No method in this class sorts or loads by it.
    ''' </summary>
    Public Property ORDEN() As Integer
        Get
            Return GetColumn("ORDEN")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ORDEN", Value)
        End Set
    End Property

End Class
