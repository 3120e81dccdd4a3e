''' <summary>
''' The DetallesEncuestaSatisfaccionClientes table.
''' </summary>
Public Class DetallesEncuestaSatisfaccionClientesDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' The table name and the column Id go to the base constructor, with Id as both the
        ' identity column and the single key column.
        MyBase.New("DetallesEncuestaSatisfaccionClientes", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Built during construction, after the base constructor and before the connection string line,
    ''' then handed to Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Id is the only column this Where exposes, so other columns such as Consecutivo cannot be
        ''' filtered through it.
        ''' </summary>
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        ' Returns whatever LoadByKeys reports for the single Id value.
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Cinco, Cuatro, Dos, Tres and Uno are all Integer columns read and written by literal name
    ''' through GetColumn and SetColumn, so renaming a column in the table means editing both
    ''' strings of each property.
    ''' </summary>
    Public Property Cinco() As Integer
        Get
            Return GetColumn("Cinco")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Cinco", Value)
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

    Public Property Cuatro() As Integer
        Get
            Return GetColumn("Cuatro")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Cuatro", Value)
        End Set
    End Property

    Public Property Dos() As Integer
        Get
            Return GetColumn("Dos")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Dos", Value)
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
    ''' Preguntas is the only String-typed column of this entity.
    ''' </summary>
    Public Property Preguntas() As String
        Get
            Return GetColumn("Preguntas")
        End Get
        Set(ByVal Value As String)
            SetColumn("Preguntas", Value)
        End Set
    End Property

    Public Property Tres() As Integer
        Get
            Return GetColumn("Tres")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Tres", Value)
        End Set
    End Property

    Public Property Uno() As Integer
        Get
            Return GetColumn("Uno")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Uno", Value)
        End Set
    End Property

End Class
