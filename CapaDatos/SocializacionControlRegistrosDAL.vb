''' <summary>
''' The SocializacionControlRegistros table.
''' </summary>
Public Class SocializacionControlRegistrosDAL
    Inherits SqlClientEntity

    ''' <summary>
    ''' Passes Nothing as the second base argument while still naming Consecutivo as the key.
    ''' OrdenesComprasDAL, by contrast, passes Consecutivo in both positions.
    ''' </summary>
    Public Sub New()
        MyBase.New("SocializacionControlRegistros", Nothing, New String() {"Consecutivo"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Filtering is only available on Consecutivo. The request, approval and type columns have no
    ''' WhereParameter.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
    End Class

    ''' <summary>
    ''' The single argument matches the single key column, and the Boolean comes straight from
    ''' LoadByKeys.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        Return LoadByKeys(Consecutivo)
    End Function

    Public Property Aprobo() As String
        Get
            Return GetColumn("Aprobo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Aprobo", Value)
        End Set
    End Property

    ''' <summary>
    ''' AproboSolicitud is an Integer column, separate from the String column Aprobo. The getter
    ''' converts whatever is stored to Integer.
    ''' </summary>
    Public Property AproboSolicitud() As Integer
        Get
            Return GetColumn("AproboSolicitud")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("AproboSolicitud", Value)
        End Set
    End Property

    Public Property CambiosRealizar() As String
        Get
            Return GetColumn("CambiosRealizar")
        End Get
        Set(ByVal Value As String)
            SetColumn("CambiosRealizar", Value)
        End Set
    End Property

    Public Property Cargo() As String
        Get
            Return GetColumn("Cargo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cargo", Value)
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return GetColumn("Consecutivo")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Consecutivo", Value)
        End Set
    End Property

    Public Property Elaboro() As String
        Get
            Return GetColumn("Elaboro")
        End Get
        Set(ByVal Value As String)
            SetColumn("Elaboro", Value)
        End Set
    End Property

    ''' <summary>
    ''' Converted to Date on read, so the column must hold a value convertible to Date.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    ''' <summary>
    ''' JustificacionRechazo and RazonSolicitud are free-text columns set independently. Nothing
    ''' here requires either one for any value of AproboSolicitud.
    ''' </summary>
    Public Property JustificacionRechazo() As String
        Get
            Return GetColumn("JustificacionRechazo")
        End Get
        Set(ByVal Value As String)
            SetColumn("JustificacionRechazo", Value)
        End Set
    End Property

    Public Property RazonSolicitud() As String
        Get
            Return GetColumn("RazonSolicitud")
        End Get
        Set(ByVal Value As String)
            SetColumn("RazonSolicitud", Value)
        End Set
    End Property

    Public Property Reviso() As String
        Get
            Return GetColumn("Reviso")
        End Get
        Set(ByVal Value As String)
            SetColumn("Reviso", Value)
        End Set
    End Property

    Public Property Solicitante() As String
        Get
            Return GetColumn("Solicitante")
        End Get
        Set(ByVal Value As String)
            SetColumn("Solicitante", Value)
        End Set
    End Property

    ''' <summary>
    ''' TipoArchivoDocumento and TipoSolicitud are stored as Integers, and this class defines no
    ''' allowed values or ranges for them.
    ''' </summary>
    Public Property TipoArchivoDocumento() As Integer
        Get
            Return GetColumn("TipoArchivoDocumento")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TipoArchivoDocumento", Value)
        End Set
    End Property

    Public Property TipoSolicitud() As Integer
        Get
            Return GetColumn("TipoSolicitud")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TipoSolicitud", Value)
        End Set
    End Property

End Class
