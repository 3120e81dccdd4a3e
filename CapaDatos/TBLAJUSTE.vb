''' <summary>
''' The TBLAJUSTE table.
''' </summary>
Public Class TBLAJUSTE
    Inherits SqlClientEntity

    ''' <summary>
    ''' Passes Nothing for both the second argument and the key column list. The class also declares
    ''' no Where and no LoadByPrimaryKey, so it offers no key-based load of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLAJUSTE", Nothing, Nothing)
        ConnectionString = Conectar.Conexion
    End Sub

    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    ''' <summary>
    ''' Converted to Decimal on read, so the stored value must be convertible to Decimal.
    ''' </summary>
    Public Property CANTIDAD() As Decimal
        Get
            Return GetColumn("CANTIDAD")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("CANTIDAD", Value)
        End Set
    End Property

    ''' <summary>
    ''' MES is typed as a String, not as a Date or a number.
    ''' </summary>
    Public Property MES() As String
        Get
            Return GetColumn("MES")
        End Get
        Set(ByVal Value As String)
            SetColumn("MES", Value)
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
