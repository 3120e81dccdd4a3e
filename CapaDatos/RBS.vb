''' <summary>
''' The RBS table.
''' </summary>
Public Class RBS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Unlike the tables keyed on Consecutivo, this passes Nothing as the second base argument and
    ''' declares a three-column key, in the order RoleName, Process, Permission.
    ''' </summary>
    Public Sub New()
        MyBase.New("RBS", Nothing, New String() {"RoleName", "Process", "Permission"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only Process and RoleName can be filtered. Permission has no WhereParameter even though it
    ''' is part of the key.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Process As WhereParameter = Add("Process")
        Public ReadOnly Property RoleName As WhereParameter = Add("RoleName")
    End Class

    ''' <summary>
    ''' Exposes a ColumnNames instance, and that class's only member is the Permission constant.
    ''' </summary>
    Public ReadOnly Property MetadataName As New ColumnNames()

    Public Class ColumnNames
        Public Const Permission As String = "Permission"
    End Class

    ''' <summary>
    ''' Passes the three values to LoadByKeys in the constructor's key order. Swapping RoleName and
    ''' Process here would pair each value with the wrong column.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal RoleName As String, ByVal Process As String, ByVal Permission As String) As Boolean
        Return LoadByKeys(RoleName, Process, Permission)
    End Function

    Public Property Permission() As String
        Get
            Return GetColumn("Permission")
        End Get
        Set(ByVal Value As String)
            SetColumn("Permission", Value)
        End Set
    End Property

    Public Property Process() As String
        Get
            Return GetColumn("Process")
        End Get
        Set(ByVal Value As String)
            SetColumn("Process", Value)
        End Set
    End Property

    Public Property RoleName() As String
        Get
            Return GetColumn("RoleName")
        End Get
        Set(ByVal Value As String)
            SetColumn("RoleName", Value)
        End Set
    End Property

End Class
