''' <summary>
''' The TBLTRASLADOSBODEGAS table.
''' </summary>
Public Class TBLTRASLADOSBODEGAS
    Inherits SqlClientEntity

    Public Sub New()
        ' The key array holds "Numero" in mixed case; Where and the Numero property use the same
        ' spelling, so a rename has to change all three strings together.
        MyBase.New("TBLTRASLADOSBODEGAS", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Read-only auto-property initialized once per instance, after MyBase.New, so every access
    ''' returns the same WhereColumns object handed to Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Numero is the only column registered for Where; Fecha, Bodega and the other columns have
        ''' no entry here.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' The String argument fills the single "Numero" slot of the key array; the Boolean comes
    ''' straight from LoadByKeys.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' Anulado is typed Integer rather than Boolean, so callers work with the stored number
    ''' directly.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Bodega() As String
        Get
            Return GetColumn("Bodega")
        End Get
        Set(ByVal Value As String)
            SetColumn("Bodega", Value)
        End Set
    End Property

    ''' <summary>
    ''' Bodegahacia and Bodega are two distinct String columns, each read and written through its
    ''' own literal.
    ''' </summary>
    Public Property Bodegahacia() As String
        Get
            Return GetColumn("Bodegahacia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Bodegahacia", Value)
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

    Public Property DOCUMENTO() As String
        Get
            Return GetColumn("DOCUMENTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("DOCUMENTO", Value)
        End Set
    End Property

    ''' <summary>
    ''' ESPERA is typed Integer while NUM_DOC_ESPERA is typed String; the two are separate columns.
    ''' </summary>
    Public Property ESPERA() As Integer
        Get
            Return GetColumn("ESPERA")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ESPERA", Value)
        End Set
    End Property

    ''' <summary>
    ''' FECHACREACION and Fecha are separate Date columns, each property naming its own column
    ''' string.
    ''' </summary>
    Public Property FECHACREACION() As Date
        Get
            Return GetColumn("FECHACREACION")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHACREACION", Value)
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

    ''' <summary>
    ''' Mes is exposed as a String, not a number or Date.
    ''' </summary>
    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
        End Set
    End Property

    Public Property NIT() As String
        Get
            Return GetColumn("NIT")
        End Get
        Set(ByVal Value As String)
            SetColumn("NIT", Value)
        End Set
    End Property

    Public Property NUM_DOC_ESPERA() As String
        Get
            Return GetColumn("NUM_DOC_ESPERA")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUM_DOC_ESPERA", Value)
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

    Public Property Observaciones() As String
        Get
            Return GetColumn("Observaciones")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observaciones", Value)
        End Set
    End Property

    ''' <summary>
    ''' TRASLADO_PYG is an Integer column like Anulado and ESPERA.
    ''' </summary>
    Public Property TRASLADO_PYG() As Integer
        Get
            Return GetColumn("TRASLADO_PYG")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TRASLADO_PYG", Value)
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

    ''' <summary>
    ''' ZONA is a plain String column with no Where entry.
    ''' </summary>
    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

End Class
