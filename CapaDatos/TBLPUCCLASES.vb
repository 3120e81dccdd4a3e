''' <summary>
''' The TBLPUCCLASES table.
''' </summary>
Public Class TBLPUCCLASES
    Inherits SqlClientEntity

    ''' <summary>
    ''' Binds the entity to table TBLPUCCLASES with CODIGO as its only key column. It then sets
    ''' ConnectionString from Conectar.Conexion, so a different database has to be set on
    ''' ConnectionString after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLPUCCLASES", Nothing, New String() {"CODIGO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Track builds this once per instance, and the read-only property keeps it, so filter values
    ''' set on it stay with this entity. Only CODIGO and NOMBRE can be filtered.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
    End Class

    ''' <summary>
    ''' Each constant must equal the text passed to Add, GetColumn and SetColumn for the same
    ''' column. Nothing ties them together at compile time.
    ''' </summary>
    Public Class ColumnNames
        Public Const CODIGO As String = "CODIGO"
        Public Const NOMBRE As String = "NOMBRE"
    End Class

    ''' <summary>
    ''' The key array given to the base constructor has one entry, so this single text value fills
    ''' it. The Boolean comes straight from LoadByKeys.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal CODIGO As String) As Boolean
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

    Public Property NOMBRE() As String
        Get
            Return GetColumn("NOMBRE")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE", Value)
        End Set
    End Property

End Class
