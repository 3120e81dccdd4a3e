' Holds one record of TBLCUENTASXCOBRAR, identified by the pair Numero and Mes, in private fields
' with read/write properties, and moves it to and from the table through dOOdads. Insert, load,
' modify, delete and the existence check all address a row by that pair. The listing methods build
' Where clauses on the table object. The balance, count and free-SQL methods are handed straight
' to the table class. Unlike the quote class, Eliminar removes the row outright.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class CuentasxCobrar
    Private _Numero As String
    Private _Zona As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Nit As String
    Private _Fecha As Date
    Private _Vencimiento As Date
    Private _Vendedor As String
    Private _Valor As Decimal
    Private _SaldoInicioMes As Decimal
    Private _Debitos As Decimal
    Private _Creditos As Decimal
    ''' <summary>
    ''' The balance fields are Decimal, but SaldoInicial passes through CInt on every write, so the
    ''' table receives it rounded to a whole number.
    ''' </summary>
    Private _SaldoInicial As Decimal
    Private _CuentaContable As String
    Private _TasaCambio As Decimal
    Private _FechaCreacion As Date

    Public Property Numero() As String
        Get
            Return _Numero
        End Get

        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property


    Public Property Zona() As String
        Get
            Return _Zona
        End Get

        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property

    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As Date)
            _Vencimiento = Value
        End Set
    End Property

    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Value As String)
            _Vendedor = Value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Public Property SaldoInicioMes() As Decimal
        Get
            Return _SaldoInicioMes
        End Get
        Set(ByVal Value As Decimal)
            _SaldoInicioMes = Value
        End Set
    End Property

    Public Property Debitos() As Decimal
        Get
            Return _Debitos
        End Get
        Set(ByVal Value As Decimal)
            _Debitos = Value
        End Set
    End Property

    Public Property Creditos() As Decimal
        Get
            Return _Creditos
        End Get
        Set(ByVal Value As Decimal)
            _Creditos = Value
        End Set
    End Property

    Public Property SaldoInicial() As Decimal
        Get
            Return _SaldoInicial
        End Get
        Set(ByVal Value As Decimal)
            _SaldoInicial = Value
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property

    Public Property TasaCambio() As Decimal
        Get
            Return _TasaCambio
        End Get
        Set(ByVal Value As Decimal)
            _TasaCambio = Value
        End Set
    End Property

    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get

        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Adds a new row with every field, including the Numero and Mes key pair, and saves it.
    ''' Nothing here checks whether that pair already exists.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Cuenta As New TBLCUENTASXCOBRAR

        With Cuenta
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Zona = _Zona
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Vencimiento = _Vencimiento
            .Vendedor = _Vendedor
            .Valor = _Valor
            .Saldo_ini_mes = _SaldoInicioMes
            .Debitos = _Debitos
            .Creditos = _Creditos
            ' CInt rounds to the nearest integer with ties going to even: 150.5 becomes 150, 151.5
            ' becomes 152 and 150.7 becomes 151. A value outside the Integer range raises
            ' OverflowException before Save runs.
            .Saldo_inicial = CInt(_SaldoInicial)
            .Cuentacontable = _CuentaContable
            .TasaCambio = _TasaCambio
            .FECHACREACION = _FechaCreacion
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Numero and Mes select the row and are never reassigned, so this method cannot change the key
    ''' of an existing record. _Numero and _Mes are ignored.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String, ByVal Mes As String)
        Dim encabezado As New TBLCUENTASXCOBRAR

        With encabezado
            .LoadByPrimaryKey(Numero, Mes)
            .Zona = _Zona
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Vencimiento = _Vencimiento
            .Vendedor = _Vendedor
            .Valor = _Valor
            .Saldo_ini_mes = _SaldoInicioMes
            .Debitos = _Debitos
            .Creditos = _Creditos
            ' The same CInt rounding as in InsertarEncabezado applies here, so each modify call
            ' stores the rounded value again.
            .Saldo_inicial = CInt(_SaldoInicial)
            .Cuentacontable = _CuentaContable
            .TasaCambio = _TasaCambio
            .FECHACREACION = _FechaCreacion
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' MarkAsDeleted followed by Save removes the row from the table, whereas the quote class only
    ''' sets its voided flag.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String, ByVal Mes As String)
        Dim Cuenta As New TBLCUENTASXCOBRAR

        With Cuenta
            .LoadByPrimaryKey(Numero, Mes)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Reports whether a row with this Numero and Mes pair exists. A number that has rows only in
    ''' other months returns False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String, ByVal Mes As String) As Boolean
        Dim Cuenta As New TBLCUENTASXCOBRAR

        Cuenta.LoadByPrimaryKey(Numero, Mes)

        If Cuenta.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim Tabla As New TBLCUENTASXCOBRAR

        With Tabla
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Wraps the value in % wildcards and uses LIKE, so it matches anywhere in the number.
    ''' Searching for 12 returns 12, 120 and 312 alike, across all months.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim tblcuentas As New TBLCUENTASXCOBRAR

        With tblcuentas
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function


    ''' <summary>
    ''' Numero goes through CInt before the exact match, so "0042" finds 42. Text that is not
    ''' numeric throws InvalidCastException before any query runs. Both the number and the month
    ''' must match.
    ''' </summary>
    Public Function ListarPorNumeroMes(ByVal Numero As String, ByVal Mes As String) As DataTable
        Dim tblcuentas As New TBLCUENTASXCOBRAR

        With tblcuentas
            .Where.Numero.Value = CInt(Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Where.Mes.Value = Mes
            .Where.Mes.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Loads the row for Numero and Mes into the fields. _Numero and _Mes are not read from the row
    ''' and keep whatever values they held before.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String, ByVal Mes As String)
        Dim tblcuentas As New TBLCUENTASXCOBRAR

        With tblcuentas

            .LoadByPrimaryKey(Numero, Mes)
            _Zona = .Zona
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _Vencimiento = .Vencimiento
            _Vendedor = .Vendedor
            _Valor = .Valor
            _SaldoInicioMes = .Saldo_ini_mes
            _Debitos = .Debitos
            _Creditos = .Creditos
            ' The stored whole number widens back to Decimal, so the fraction dropped on write
            ' does not come back.
            _SaldoInicial = .Saldo_inicial
            _CuentaContable = .Cuentacontable
            _TasaCambio = .TasaCambio
            _FechaCreacion = .FECHACREACION

        End With
    End Sub

    ''' <summary>
    ''' Delegates to the table class's Saldo query for this Nit and month and returns its Decimal
    ''' unchanged.
    ''' </summary>
    Public Function Saldo(ByVal Nit As String, ByVal Mes As String) As Decimal
        Dim Tabla As New TBLCUENTASXCOBRAR

        Return Tabla.Saldo(Nit, Mes)
    End Function

    ''' <summary>
    ''' Passes the SQL text unchanged to CargarDataTableGenerico, along with the table name, and
    ''' returns the resulting DataTable. The content of the query is entirely up to the caller.
    ''' </summary>
    Public Function ObtenerCuentas(ByVal Sql As String) As DataTable
        Dim Tabla As New TBLCUENTASXCOBRAR

        With Tabla
            Return .CargarDataTableGenerico(Sql, "TBLCUENTASXCOBRAR")
        End With
    End Function
    ''' <summary>
    ''' Delegates to the table class's RetornarFacturasVencidas for this Nit and month and returns
    ''' its count unchanged.
    ''' </summary>
    Public Function RetornarNumeroFacturasVencidas(ByVal Nit As String, ByVal Mes As String) As Integer
        Dim Tabla As New TBLCUENTASXCOBRAR

        With Tabla
            Return .RetornarFacturasVencidas(Nit, Mes)
        End With

    End Function

End Class
