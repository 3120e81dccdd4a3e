''' <summary>
''' The TBLENSAMBLADOS table.
''' </summary>
Public Class TBLENSAMBLADOS
    Inherits SqlClientEntity

    ''' <summary>
    ''' This table is keyed by Numero as a String, and the second base argument is Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLENSAMBLADOS", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where offers Numero and Referencia, so rows can be filtered by Referencia here, while Numero
    ''' can also be loaded directly through LoadByPrimaryKey.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
        Public ReadOnly Property Referencia As WhereParameter = Add("Referencia")
    End Class

    ''' <summary>
    ''' The String key goes to LoadByKeys unchanged, and its Boolean result is returned.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property CLAVEUSUARIO() As String
        Get
            Return GetColumn("CLAVEUSUARIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLAVEUSUARIO", Value)
        End Set
    End Property

    Public Property CodigoConsecutivo() As String
        Get
            Return GetColumn("CodigoConsecutivo")
        End Get
        Set(ByVal Value As String)
            SetColumn("CodigoConsecutivo", Value)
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

    Public Property FECHACREACION() As Date
        Get
            Return GetColumn("FECHACREACION")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHACREACION", Value)
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    ''' <summary>
    ''' Referencia is a String column and the second of the two Where parameters.
    ''' </summary>
    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor", Value)
        End Set
    End Property

End Class
