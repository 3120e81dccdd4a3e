''' <summary>
''' The TBLMOVIMIENTOSBANCOS table.
''' </summary>
Public Class TBLMOVIMIENTOSBANCOS
    Inherits SqlClientEntity

    Public Sub New()
        ' Id is both the second constructor argument and the one key column, and LoadByPrimaryKey
        ' takes it as an Integer.
        MyBase.New("TBLMOVIMIENTOSBANCOS", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where and ColumnNames each expose only Id, so no other column, such as Banco or Mes, can be
    ''' filtered through Where.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Id As WhereParameter = Add("Id")
    End Class

    Public Class ColumnNames
        Public Const Id As String = "Id"
    End Class

    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    Public Property Banco() As String
        Get
            Return GetColumn("Banco")
        End Get
        Set(ByVal Value As String)
            SetColumn("Banco", Value)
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

    Public Property Documento() As String
        Get
            Return GetColumn("Documento")
        End Get
        Set(ByVal Value As String)
            SetColumn("Documento", Value)
        End Set
    End Property

    ''' <summary>
    ''' Entrada and Salida are separate Decimal columns, and this class keeps no running balance. A
    ''' net figure such as Entrada 500 minus Salida 200 = 300 is not computed here.
    ''' </summary>
    Public Property Entrada() As Decimal
        Get
            Return GetColumn("Entrada")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Entrada", Value)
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

    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
        End Set
    End Property

    ''' <summary>
    ''' Mes is a String kept apart from Fecha; setting Fecha does not update it.
    ''' </summary>
    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
        End Set
    End Property

    Public Property Salida() As Decimal
        Get
            Return GetColumn("Salida")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Salida", Value)
        End Set
    End Property

End Class
