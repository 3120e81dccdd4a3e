''' <summary>
''' The TPVAsignadas table.
''' </summary>
Public Class TPVAsignadas
    Inherits SqlClientEntity

    Public Sub New()
        ' Composite key: "Usuario" first, "Terminal" second; LoadByPrimaryKey passes its arguments
        ' in that same order.
        MyBase.New("TPVAsignadas", Nothing, New String() {"Usuario", "Terminal"})
        ConnectionString = Conectar.Conexion
    End Sub

    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Only Usuario is registered; Terminal, though part of the key, has no Where entry.
        ''' </summary>
        Public ReadOnly Property Usuario As WhereParameter = Add("Usuario")
    End Class

    Public Function LoadByPrimaryKey(ByVal Usuario As String, ByVal Terminal As String) As Boolean
        ' Argument order mirrors the key array; keep the two aligned if either changes.
        Return LoadByKeys(Usuario, Terminal)
    End Function

    Public Property Terminal() As String
        Get
            Return GetColumn("Terminal")
        End Get
        Set(ByVal Value As String)
            SetColumn("Terminal", Value)
        End Set
    End Property

    Public Property Usuario() As String
        Get
            Return GetColumn("Usuario")
        End Get
        Set(ByVal Value As String)
            SetColumn("Usuario", Value)
        End Set
    End Property

End Class
