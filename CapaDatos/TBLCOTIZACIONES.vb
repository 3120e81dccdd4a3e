''' <summary>
''' The TBLCOTIZACIONES table.
''' </summary>
Public Class TBLCOTIZACIONES
    Inherits SqlClientEntity

    Public Sub New()
        ' Numero is the only key column, and the second argument is Nothing, unlike TBLCOSTOS,
        ' which passes its key name there.
        MyBase.New("TBLCOTIZACIONES", Nothing, New String() {"Numero"})
        ' The connection string comes from Conectar.Conexion once the base constructor has
        ' finished.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Built once per instance, after the base constructor and before the connection string
    ''' assignment, so repeated reads share one WhereColumns object.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Only Nit can be filtered through Where; Numero, the key, is reached through
        ''' LoadByPrimaryKey or ListarFacturasPorNumero instead.
        ''' </summary>
        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
    End Class

    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        ' The single String argument fills the single Numero key.
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' Each property passes its column name with the table's own spelling and case, such as
    ''' FECHACREACION beside Fecha, and each string must match its column exactly.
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

    Public Property CLAVEUSUARIO() As String
        Get
            Return GetColumn("CLAVEUSUARIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLAVEUSUARIO", Value)
        End Set
    End Property

    Public Property Descuento() As Decimal
        Get
            Return GetColumn("Descuento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Descuento", Value)
        End Set
    End Property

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

    Public Property FORMAPAG() As String
        Get
            Return GetColumn("FORMAPAG")
        End Get
        Set(ByVal Value As String)
            SetColumn("FORMAPAG", Value)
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

    Public Property GARANTIA() As Decimal
        Get
            Return GetColumn("GARANTIA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("GARANTIA", Value)
        End Set
    End Property

    Public Property Iva() As Decimal
        Get
            Return GetColumn("Iva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Iva", Value)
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

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    ''' <summary>
    ''' Numero is the key column and is held as text; both LoadByPrimaryKey and the LIKE search in
    ''' ListarFacturasPorNumero work on this value.
    ''' </summary>
    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    ''' <summary>
    ''' OBSERVACIONC, OBSERVACIONES, OBSERVACIONESA and OBSERVACIONESB are four separate columns
    ''' whose names differ only at the end, so a copied property must have its string checked.
    ''' </summary>
    Public Property OBSERVACIONC() As String
        Get
            Return GetColumn("OBSERVACIONC")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONC", Value)
        End Set
    End Property

    Public Property OBSERVACIONES() As String
        Get
            Return GetColumn("OBSERVACIONES")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONES", Value)
        End Set
    End Property

    Public Property OBSERVACIONESA() As String
        Get
            Return GetColumn("OBSERVACIONESA")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONESA", Value)
        End Set
    End Property

    Public Property OBSERVACIONESB() As String
        Get
            Return GetColumn("OBSERVACIONESB")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONESB", Value)
        End Set
    End Property

    Public Property OTROS() As String
        Get
            Return GetColumn("OTROS")
        End Get
        Set(ByVal Value As String)
            SetColumn("OTROS", Value)
        End Set
    End Property

    Public Property PERDIDAS() As String
        Get
            Return GetColumn("PERDIDAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("PERDIDAS", Value)
        End Set
    End Property

    Public Property SITIOENT() As String
        Get
            Return GetColumn("SITIOENT")
        End Get
        Set(ByVal Value As String)
            SetColumn("SITIOENT", Value)
        End Set
    End Property

    Public Property TIEMPOENT() As String
        Get
            Return GetColumn("TIEMPOENT")
        End Get
        Set(ByVal Value As String)
            SetColumn("TIEMPOENT", Value)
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

    Public Property Vencimiento() As Date
        Get
            Return GetColumn("Vencimiento")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Vencimiento", Value)
        End Set
    End Property

    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
        End Set
    End Property

    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

    ''' <summary>The quotations whose Numero contains the text, in ascending Numero.</summary>
    Public Function ListarFacturasPorNumero(ByVal Numero As String) As DataTable
        ' Wrapping the text in % lets LIKE match it anywhere. For "12" the pattern is "%12%",
        ' which finds 12, A-120 and 0012, ordered by Numero as text. A Nothing argument
        ' concatenates as an empty string in VB, which gives "%%" and matches every row whose
        ' Numero is not NULL. A % or _ inside the text also acts as a wildcard. The pattern goes
        ' in as the {0} argument, not into the SQL text.
        LoadFromRawSql("SELECT * FROM [TBLCOTIZACIONES] WHERE Numero LIKE {0} ORDER BY Numero", "%" & Numero & "%")
        ' Callers get the matching rows as a DataTable read through column names such as Numero
        ' and Nit, not through this class's typed properties.
        Return DefaultView.ToTable()
    End Function

End Class
