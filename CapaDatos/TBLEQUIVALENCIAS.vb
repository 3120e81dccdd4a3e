''' <summary>
''' The TBLEQUIVALENCIAS table.
''' </summary>
Public Class TBLEQUIVALENCIAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' This table is keyed by REFERENCIA as a String, with Nothing as the second base argument.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLEQUIVALENCIAS", Nothing, New String() {"REFERENCIA"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where offers NOMBRE and REFERENCIA, so the Decimal CANTIDAD cannot be filtered through it.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
        Public ReadOnly Property REFERENCIA As WhereParameter = Add("REFERENCIA")
    End Class

    Public Function LoadByPrimaryKey(ByVal REFERENCIA As String) As Boolean
        Return LoadByKeys(REFERENCIA)
    End Function

    Public Property CANTIDAD() As Decimal
        Get
            Return GetColumn("CANTIDAD")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("CANTIDAD", Value)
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

    Public Property REFERENCIA() As String
        Get
            Return GetColumn("REFERENCIA")
        End Get
        Set(ByVal Value As String)
            SetColumn("REFERENCIA", Value)
        End Set
    End Property

End Class
