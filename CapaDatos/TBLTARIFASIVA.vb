''' <summary>
''' The TBLTARIFASIVA table.
''' </summary>
Public Class TBLTARIFASIVA
    Inherits SqlClientEntity

    ''' <summary>
    ''' Table TBLTARIFASIVA, keyed by CODIGO, with the starting connection string from
    ''' Conectar.Conexion.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLTARIFASIVA", Nothing, New String() {"CODIGO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only CODIGO can be filtered. The eight account and detail text columns and PORCENTAJE have
    ''' no Where parameters.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
    End Class

    ''' <summary>
    ''' One text key value for the one-element key array. LoadByKeys supplies the Boolean.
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

    ''' <summary>
    ''' CUENTACOMPRAS and CUENTAVENTAS are separate text columns, each read and written only under
    ''' its own literal.
    ''' </summary>
    Public Property CUENTACOMPRAS() As String
        Get
            Return GetColumn("CUENTACOMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTACOMPRAS", Value)
        End Set
    End Property

    Public Property CUENTAVENTAS() As String
        Get
            Return GetColumn("CUENTAVENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTAVENTAS", Value)
        End Set
    End Property

    ''' <summary>
    ''' The four DETALLE columns have near-identical names. Each property uses one literal in both
    ''' getter and setter, so editing only one of them would split reads and writes across two
    ''' columns.
    ''' </summary>
    Public Property DETALLECOMPRAS() As String
        Get
            Return GetColumn("DETALLECOMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DETALLECOMPRAS", Value)
        End Set
    End Property

    Public Property DETALLEDEVCOMPRAS() As String
        Get
            Return GetColumn("DETALLEDEVCOMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DETALLEDEVCOMPRAS", Value)
        End Set
    End Property

    Public Property DETALLEDEVVENTAS() As String
        Get
            Return GetColumn("DETALLEDEVVENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DETALLEDEVVENTAS", Value)
        End Set
    End Property

    Public Property DETALLEVENTAS() As String
        Get
            Return GetColumn("DETALLEVENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DETALLEVENTAS", Value)
        End Set
    End Property

    ''' <summary>
    ''' DEVOLUCIONCOMPRAS and DEVOLUCIONVENTAS are text columns handled the same way as the other
    ''' account columns.
    ''' </summary>
    Public Property DEVOLUCIONCOMPRAS() As String
        Get
            Return GetColumn("DEVOLUCIONCOMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DEVOLUCIONCOMPRAS", Value)
        End Set
    End Property

    Public Property DEVOLUCIONVENTAS() As String
        Get
            Return GetColumn("DEVOLUCIONVENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DEVOLUCIONVENTAS", Value)
        End Set
    End Property

    ''' <summary>
    ''' The only non-text column of this table. As a Decimal, it keeps a value such as 5.5 exact.
    ''' </summary>
    Public Property PORCENTAJE() As Decimal
        Get
            Return GetColumn("PORCENTAJE")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PORCENTAJE", Value)
        End Set
    End Property

End Class
