''' <summary>
''' The control10 table.
''' </summary>
Public Class TBLCONTROL
    Inherits SqlClientEntity

    Public Sub New()
        ' Maps the class to the table control10, keyed by Id. The second argument names the Id
        ' column, where the other entity classes pass Nothing. No WhereColumns set is declared, so
        ' any filtering relies on the base class.
        MyBase.New("control10", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Takes an Integer to match the Id key.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Ano, Anomescomienzo and Mes are String properties, so any comparison on them here is a
    ''' string comparison.
    ''' </summary>
    Public Property Ano() As String
        Get
            Return GetColumn("Ano")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ano", Value)
        End Set
    End Property

    Public Property Anomescomienzo() As String
        Get
            Return GetColumn("Anomescomienzo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Anomescomienzo", Value)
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

    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
        End Set
    End Property

    Public Property Version() As String
        Get
            Return GetColumn("Version")
        End Get
        Set(ByVal Value As String)
            SetColumn("Version", Value)
        End Set
    End Property

End Class
