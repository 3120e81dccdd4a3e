''' <summary>
''' The TBLNOTASINTERNAS table.
''' </summary>
Public Class TBLNOTASINTERNAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' A one-column key on Numero, with Nothing as the second base argument, as in the other note
    ''' tables.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLNOTASINTERNAS", Nothing, New String() {"Numero"})
        ' The connection string comes from Conectar.Conexion for each new instance.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where is tracked per instance and offers the key column Numero as its only filter.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Numero is forwarded unchanged as the single value to LoadByKeys.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' The stored Anulado value is converted to Integer on read; no permitted values are enforced
    ''' here.
    ''' </summary>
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

    ''' <summary>
    ''' Comprobante and Factura are two independent string columns; neither takes part in the key or
    ''' the filter.
    ''' </summary>
    Public Property Comprobante() As String
        Get
            Return GetColumn("Comprobante")
        End Get
        Set(ByVal Value As String)
            SetColumn("Comprobante", Value)
        End Set
    End Property

    Public Property Cuentacontable() As String
        Get
            Return GetColumn("Cuentacontable")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuentacontable", Value)
        End Set
    End Property

    ''' <summary>
    ''' Espera and NUM_DOC_ESPERA are set independently; changing one does not touch the other.
    ''' </summary>
    Public Property Espera() As Integer
        Get
            Return GetColumn("Espera")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Espera", Value)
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

    Public Property Factura() As String
        Get
            Return GetColumn("Factura")
        End Get
        Set(ByVal Value As String)
            SetColumn("Factura", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fecha, FECHACREACION and Vencimiento are three separate Date columns, and this class
    ''' performs no check that Vencimiento falls after Fecha.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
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

    ''' <summary>
    ''' Valor is Decimal, so the amount keeps its exact decimal digits in the entity.
    ''' </summary>
    Public Property Valor() As Decimal
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor", Value)
        End Set
    End Property

    Public Property Vencimiento() As Date
        Get
            Return GetColumn("Vencimiento")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Vencimiento", Value)
        End Set
    End Property

    ''' <summary>
    ''' ZONA is an ordinary string column outside the key.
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
