''' <summary>
''' The DetallesOrdenesCompras table.
''' </summary>
Public Class DetallesOrdenesComprasDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds to DetallesOrdenesCompras with Id as the identity column and the single key
        ' column.
        MyBase.New("DetallesOrdenesCompras", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Track gets the filter set during construction, before ConnectionString is assigned, because
    ''' member initializers run right after MyBase.New.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Id is the only registered filter column, so queries on Consecutivo or X cannot go
        ''' through Where.
        ''' </summary>
        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        ' Loads by the single Id key, returning the result of LoadByKeys as is.
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' BaseFotoCelda is held as a String, not a number, so any arithmetic on it needs a conversion
    ''' first.
    ''' </summary>
    Public Property BaseFotoCelda() As String
        Get
            Return GetColumn("BaseFotoCelda")
        End Get
        Set(ByVal Value As String)
            SetColumn("BaseFotoCelda", Value)
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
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

    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return GetColumn("Observacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observacion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Temperatura, Cantidad and Total are Decimal, so values like 21.5 keep their fraction through
    ''' these properties.
    ''' </summary>
    Public Property Temperatura() As Decimal
        Get
            Return GetColumn("Temperatura")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Temperatura", Value)
        End Set
    End Property

    Public Property Total() As Decimal
        Get
            Return GetColumn("Total")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Total", Value)
        End Set
    End Property

    ''' <summary>
    ''' X is read and written under the literal name "X", which must match the column name exactly.
    ''' </summary>
    Public Property X() As Integer
        Get
            Return GetColumn("X")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("X", Value)
        End Set
    End Property

End Class
