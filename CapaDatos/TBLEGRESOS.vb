''' <summary>
''' The TBLEGRESOS table.
''' </summary>
Public Class TBLEGRESOS
    Inherits SqlClientEntity

    ''' <summary>
    ''' The key array names Numero and the second base argument is Nothing, as in TBLDOMICILIOS.
    ''' Conectar.Conexion is applied only after the base constructor has run.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLEGRESOS", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Nit is the only column Where can filter, so lookups by Numero go through LoadByPrimaryKey or
    ''' ListarEgresosPorNumero instead.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
    End Class

    ''' <summary>
    ''' Numero is a String key in this table. The text goes to LoadByKeys as given, and its Boolean
    ''' result is returned as is.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' AUTORIZO, ELABORO and REVISO are three independent String columns. No member of this class
    ''' fills or checks them, so the caller sets each one.
    ''' </summary>
    Public Property AUTORIZO() As String
        Get
            Return GetColumn("AUTORIZO")
        End Get
        Set(ByVal Value As String)
            SetColumn("AUTORIZO", Value)
        End Set
    End Property

    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Banco() As String
        Get
            Return GetColumn("Banco")
        End Get
        Set(ByVal Value As String)
            SetColumn("Banco", Value)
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

    Public Property Cheque() As String
        Get
            Return GetColumn("Cheque")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cheque", Value)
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

    Public Property ELABORO() As String
        Get
            Return GetColumn("ELABORO")
        End Get
        Set(ByVal Value As String)
            SetColumn("ELABORO", Value)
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

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    ''' <summary>
    ''' Fechacobro is a Date in this table, unlike the String Fechacobro of TBLDISTRIBUCIONESPAGO,
    ''' so code that copies values between the two needs a conversion.
    ''' </summary>
    Public Property Fechacobro() As Date
        Get
            Return GetColumn("Fechacobro")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fechacobro", Value)
        End Set
    End Property

    ''' <summary>
    ''' Formapago is an Integer here but a String in TBLDISTRIBUCIONESPAGO.
    ''' </summary>
    Public Property Formapago() As Integer
        Get
            Return GetColumn("Formapago")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Formapago", Value)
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

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    ''' <summary>
    ''' Numero is the String key column that both LoadByPrimaryKey and ListarEgresosPorNumero match
    ''' on.
    ''' </summary>
    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    Public Property Opciones() As Integer
        Get
            Return GetColumn("Opciones")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Opciones", Value)
        End Set
    End Property

    Public Property PERIODO() As String
        Get
            Return GetColumn("PERIODO")
        End Get
        Set(ByVal Value As String)
            SetColumn("PERIODO", Value)
        End Set
    End Property

    Public Property REVISO() As String
        Get
            Return GetColumn("REVISO")
        End Get
        Set(ByVal Value As String)
            SetColumn("REVISO", Value)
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

    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

    ''' <summary>The payments whose Numero contains the text, in ascending Numero.</summary>
    Public Function ListarEgresosPorNumero(ByVal Numero As String) As DataTable
        ' The text is wrapped in % on both sides. For example, Numero "12" gives the pattern
        ' "%12%", which matches "0012" and "1203" alike. A Nothing or empty Numero gives "%%",
        ' which matches every row whose Numero is not NULL. A % or _ inside the text acts as a
        ' LIKE wildcard. This method passes the pattern as the {0} argument instead of pasting it
        ' into the SQL text.
        LoadFromRawSql("SELECT * FROM [TBLEGRESOS] WHERE Numero LIKE {0} ORDER BY Numero", "%" & Numero & "%")
        ' The caller receives a new DataTable that ToTable builds from DefaultView after the load.
        Return DefaultView.ToTable()
    End Function

End Class
