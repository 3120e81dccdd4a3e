''' <summary>
''' The TBLDOMICILIOS table.
''' </summary>
Public Class TBLDOMICILIOS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Unlike TBLDISTRIBUCIONESPAGO, the second base argument is Nothing. The key array names
    ''' CODIGO, the column that LoadByPrimaryKey looks up with a String value.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDOMICILIOS", Nothing, New String() {"CODIGO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where offers CODIGO and NOMBRE but not VALOR, so the Decimal VALOR cannot be filtered
    ''' through it.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
    End Class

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

    Public Property VALOR() As Decimal
        Get
            Return GetColumn("VALOR")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALOR", Value)
        End Set
    End Property

End Class
