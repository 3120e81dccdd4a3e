''' <summary>
''' The CodigosOperaciones table.
''' </summary>
Public Class CodigosOperacionesDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Unlike the other entities, this one passes Nothing as the second argument, and its only
        ' key column is the text column Codigo.
        MyBase.New("CodigosOperaciones", Nothing, New String() {"Codigo"})
        ' Uses the same Conectar.Conexion lookup as every other entity, read once here.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Both columns of this entity, Codigo and Nombre, can be filtered.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Codigo As WhereParameter = Add("Codigo")
        Public ReadOnly Property Nombre As WhereParameter = Add("Nombre")
    End Class

    Public Class ColumnNames
        Public Const Codigo As String = "Codigo"
        Public Const Nombre As String = "Nombre"
    End Class

    ''' <summary>
    ''' Because Codigo is the key and holds text, this overload takes a String rather than an
    ''' Integer.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Codigo As String) As Boolean
        Return LoadByKeys(Codigo)
    End Function

    Public Property Codigo() As String
        Get
            Return GetColumn("Codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Codigo", Value)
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
