''' <summary>
''' The TBLCUENTASXCOBRAR table.
''' </summary>
Public Class TBLCUENTASXCOBRAR
    Inherits EntidadGenerica

    Public Sub New()
        ' The key is Numero and Mes together, so one document number can have a row for each
        ' month. The second argument is Nothing.
        MyBase.New("TBLCUENTASXCOBRAR", Nothing, New String() {"Numero", "Mes"})
        ' The connection string is read from Conectar.Conexion after the base constructor.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' One WhereColumns object per instance, created after the base constructor and before the
    ''' connection string line.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Mes and Numero, the two key columns, are the filterable ones; Nit is not offered here.
        ''' </summary>
        Public ReadOnly Property Mes As WhereParameter = Add("Mes")
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    Public Function LoadByPrimaryKey(ByVal Numero As String, ByVal Mes As String) As Boolean
        ' Arguments follow the key list order, Numero then Mes. Swapping them looks up a different
        ' row.
        Return LoadByKeys(Numero, Mes)
    End Function

    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property Creditos() As Decimal
        Get
            Return GetColumn("Creditos")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Creditos", Value)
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

    Public Property Debitos() As Decimal
        Get
            Return GetColumn("Debitos")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Debitos", Value)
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

    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    ''' <summary>
    ''' Saldo_ini_mes is the column the Saldo and overdue formulas add. Saldo_inicial is a separate
    ''' column that neither formula reads.
    ''' </summary>
    Public Property Saldo_ini_mes() As Decimal
        Get
            Return GetColumn("Saldo_ini_mes")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Saldo_ini_mes", Value)
        End Set
    End Property

    Public Property Saldo_inicial() As Decimal
        Get
            Return GetColumn("Saldo_inicial")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Saldo_inicial", Value)
        End Set
    End Property

    Public Property TasaCambio() As Decimal
        Get
            Return GetColumn("TasaCambio")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TasaCambio", Value)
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

    Public Property Zona() As String
        Get
            Return GetColumn("Zona")
        End Get
        Set(ByVal Value As String)
            SetColumn("Zona", Value)
        End Set
    End Property

    ''' <summary>
    ''' The customer's balance for the month: Valor + Saldo_ini_mes + Debitos - Creditos summed over
    ''' the customer's receivables of that month, as the closing carries them; 0 when there are none.
    ''' </summary>
    Public ReadOnly Property Saldo(ByVal Nit As String, ByVal Mes As String) As Decimal
        Get
            ' Nit and Mes here are the getter's parameters, which shadow the Nit and Mes
            ' properties, so the loaded row's own values play no part, and the query runs on every
            ' read. Example: rows (Valor 100, Saldo_ini_mes 20, Debitos 30, Creditos 50) and (40,
            ' 0, 0, 10) give 100 + 30 = 130. Anulado is not tested, so every row for that Nit and
            ' Mes is summed.
            Dim Total As Object = LoadFromRawSql("SELECT SUM(Valor + Saldo_ini_mes + Debitos - Creditos) FROM [TBLCUENTASXCOBRAR] WHERE Nit = {0} AND Mes = {1}", Nit, Mes)
            ' SUM over no rows yields NULL in SQL. When the result comes back as Nothing, the
            ' property returns 0; any other value is converted by CDec.
            Return If(Total Is Nothing, 0D, CDec(Total))
        End Get
    End Property

    ''' <summary>
    ''' How many of the customer's receivables of the month are overdue: due before today with a
    ''' balance still open.
    ''' </summary>
    Public Function RetornarFacturasVencidas(ByVal Nit As String, ByVal Mes As String) As Integer
        ' A row counts when its Vencimiento is strictly before Date.Today, which is midnight of
        ' the current local date, and the same balance formula as Saldo is above 0. A row due
        ' yesterday with balance 15 counts; one due today, or one with a balance of 0 or below,
        ' does not. COUNT(*) gives 0 when nothing matches, so CInt always receives a number.
        Return CInt(LoadFromRawSql("SELECT COUNT(*) FROM [TBLCUENTASXCOBRAR] WHERE Nit = {0} AND Mes = {1} AND Vencimiento < {2} AND Valor + Saldo_ini_mes + Debitos - Creditos > 0", Nit, Mes, Date.Today))
    End Function

End Class
