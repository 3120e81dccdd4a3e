''' <summary>
''' The TBLDANE table.
''' </summary>
Public Class TBLDANE
    Inherits SqlClientEntity

    Public Sub New()
        ' CODIGO, a String, is the only key, and the second argument is Nothing.
        MyBase.New("TBLDANE", Nothing, New String() {"CODIGO"})
        ' The connection string is copied from Conectar.Conexion after the base constructor.
        ConnectionString = Conectar.Conexion
    End Sub

    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        ''' <summary>
        ''' Filtering is possible by CODIGO or NOMBREMUNICIPIO; CODIGODEPARTAMENTO and the other
        ''' columns are not offered here.
        ''' </summary>
        Public ReadOnly Property NOMBREMUNICIPIO As WhereParameter = Add("NOMBREMUNICIPIO")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' These constants repeat the strings used by WhereColumns and by the properties, so
        ''' renaming a column means changing all three places together.
        ''' </summary>
        Public Const CODIGO As String = "CODIGO"
        Public Const NOMBREMUNICIPIO As String = "NOMBREMUNICIPIO"
    End Class

    Public Function LoadByPrimaryKey(ByVal CODIGO As String) As Boolean
        ' The single argument fills the single CODIGO key.
        Return LoadByKeys(CODIGO)
    End Function

    Public Property CODIGO() As String
        Get
            Return GetColumn("CODIGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO", Value)
        End Set
    End Property

    Public Property CODIGODEPARTAMENTO() As String
        Get
            Return GetColumn("CODIGODEPARTAMENTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGODEPARTAMENTO", Value)
        End Set
    End Property

    Public Property CODIGOMUNICIPIO() As String
        Get
            Return GetColumn("CODIGOMUNICIPIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGOMUNICIPIO", Value)
        End Set
    End Property

    Public Property NOMBREDEPARTAMENTO() As String
        Get
            Return GetColumn("NOMBREDEPARTAMENTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBREDEPARTAMENTO", Value)
        End Set
    End Property

    Public Property NOMBREMUNICIPIO() As String
        Get
            Return GetColumn("NOMBREMUNICIPIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBREMUNICIPIO", Value)
        End Set
    End Property

End Class
