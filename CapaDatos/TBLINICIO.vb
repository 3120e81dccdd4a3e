''' <summary>
''' The TBLINICIO table.
''' </summary>
Public Class TBLINICIO
    Inherits SqlClientEntity

    Public Sub New()
        ' Nit is the single key column. LoadByPrimaryKey hands its one argument to LoadByKeys to
        ' fetch the matching row.
        MyBase.New("TBLINICIO", Nothing, New String() {"Nit"})
        ConnectionString = Conectar.Conexion
    End Sub

    Public Function LoadByPrimaryKey(ByVal Nit As String) As Boolean
        Return LoadByKeys(Nit)
    End Function

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    ''' <summary>
    ''' Valor is declared Integer here, so the getter passes the stored value through an Integer
    ''' conversion.
    ''' </summary>
    Public Property Valor() As Integer
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Valor", Value)
        End Set
    End Property

End Class
