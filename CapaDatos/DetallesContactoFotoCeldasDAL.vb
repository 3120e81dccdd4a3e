''' <summary>
''' The DetallesContactoFotoCeldas table.
''' </summary>
Public Class DetallesContactoFotoCeldasDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Unlike its parent-named entity, this table is keyed by Id, and that column also fills
        ' the second argument.
        MyBase.New("DetallesContactoFotoCeldas", "Id", New String() {"Id"})
        ' Same one-time read of Conectar.Conexion as the other entities.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Besides the key Id, Consecutivo can be filtered, the same column name that keys
    ''' ContactoFotoCeldasDAL. This lets rows be selected by Consecutivo, not only by Id.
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
    ''' Loads by Id, the one key column, not by Consecutivo.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' A, B and C each read and write the column of the same name as a Decimal.
    ''' </summary>
    Public Property A() As Decimal
        Get
            Return GetColumn("A")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("A", Value)
        End Set
    End Property

    Public Property B() As Decimal
        Get
            Return GetColumn("B")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("B", Value)
        End Set
    End Property

    Public Property C() As Decimal
        Get
            Return GetColumn("C")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("C", Value)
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

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    ''' <summary>
    ''' Hora is a Date like Fecha, so both carry a date part and a time part. The class does not
    ''' split or merge them.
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

    Public Property Nombre() As String
        Get
            Return GetColumn("Nombre")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre", Value)
        End Set
    End Property

    ''' <summary>
    ''' NumeroLote is text, so lot identifiers keep any letters or leading zeros.
    ''' </summary>
    Public Property NumeroLote() As String
        Get
            Return GetColumn("NumeroLote")
        End Get
        Set(ByVal Value As String)
            SetColumn("NumeroLote", Value)
        End Set
    End Property

End Class
