' Holds one payment-distribution record in memory and moves it to and from the
' TBLDISTRIBUCIONESPAGO table through the CapaDatos entity. Callers fill the properties and call
' InsertarEncabezado, or load a row with CargarEncabezado, adjust it and write it back with
' ModificarEncabezado under the same key. Eliminar annuls a row by setting Anulado to 1 rather
' than removing it. Saldo and ObtenerCuentas do not touch the distribution table; they pass
' straight through to TBLCUENTASXCOBRAR for receivable balances and ad hoc queries.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DistribucionPagos

    ''' <summary>
    ''' Reached only through the Id property; the data methods receive the key as an argument, so
    ''' callers pass it explicitly to ModificarEncabezado, Eliminar and ValidarExistencia.
    ''' </summary>
    Private _Id As Integer
    Private _Numero As Integer
    Private _Tipo As String
    Private _Mes As String
    Private _FechaHora As Date
    Private _FormaPago As String
    Private _Cheque As String
    Private _Entidad As String
    Private _FechaCobro As String
    Private _Origen As Integer
    Private _Valor As Decimal
    Private _Devuelta As Decimal
    Private _Anulado As Integer
    Private _Consignacion As String
    Private _SaldoInicial As Decimal
    Private _Terminal As String
    ''' <summary>
    ''' Has no property. It is written by InsertarEncabezado and ModificarEncabezado and filled only
    ''' by CargarEncabezado, so an instance never loaded sends 0.
    ''' </summary>
    Private _Espera As Integer
    Private _Zona As String
    Private _FechaCreacion As Date


#Region "Propiedades"

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Numero() As Integer
        Get
            Return _Numero
        End Get
        Set(ByVal value As Integer)
            _Numero = value
        End Set
    End Property

    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal value As String)
            _Tipo = value
        End Set
    End Property
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal value As Date)
            _FechaHora = value
        End Set
    End Property
    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal value As String)
            _FormaPago = value
        End Set
    End Property
    Public Property Cheque() As String
        Get
            Return _Cheque
        End Get
        Set(ByVal value As String)
            _Cheque = value
        End Set
    End Property
    Public Property Entidad() As String
        Get
            Return _Entidad
        End Get
        Set(ByVal value As String)
            _Entidad = value
        End Set
    End Property
    Public Property FechaCobro() As Date
        Get
            Return _FechaCobro
        End Get
        Set(ByVal value As Date)
            _FechaCobro = value
        End Set
    End Property

    Public Property Origen() As Integer
        Get
            Return _Origen
        End Get
        Set(ByVal value As Integer)
            _Origen = value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Public Property Devuelta() As Decimal
        Get
            Return _Devuelta
        End Get
        Set(ByVal value As Decimal)
            _Devuelta = value
        End Set
    End Property

    ''' <summary>
    ''' Integer here; Eliminar sets it to 1 to mark the row annulled.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property

    Public Property Consignacion() As String
        Get
            Return _Consignacion
        End Get
        Set(ByVal value As String)
            _Consignacion = value
        End Set
    End Property

    Public Property SaldoInicial() As Decimal
        Get
            Dim Res As Decimal
            Res = _SaldoInicial
            Return Res
        End Get
        Set(ByVal value As Decimal)
            _SaldoInicial = value
        End Set
    End Property

    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property
    Public Property Terminal() As String
        Get
            Return _Terminal
        End Get
        Set(ByVal value As String)
            _Terminal = value
        End Set
    End Property
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As Date)
            _FechaCreacion = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Copies every field except _Id into a new row created by AddNew, then saves it.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        With Distribuciones
            .AddNew() 'Adicionamos un nuevo registro
            .Numero = _Numero
            .Tipo = _Tipo
            .Mes = _Mes
            .Fechahora = _FechaHora
            .Formapago = _FormaPago
            .Cheque = _Cheque
            .Entidad = _Entidad
            .Fechacobro = _FechaCobro
            .Origen = _Origen
            .Valor = _Valor
            .Devuelta = _Devuelta
            .Anulado = _Anulado
            .Consignacion = _Consignacion
            .Saldo_inicial = _SaldoInicial
            .Terminal = _Terminal
            .Espera = _Espera
            .ZONA = _Zona
            .FECHACREACION = _FechaCreacion
            .Save() 'Logica para Determinar si inserta o modifica
        End With
    End Sub

    ''' <summary>
    ''' Loads by Id and overwrites every column, Numero included, with the current fields, so a
    ''' field never set sends its default (Nothing, 0 or Date.MinValue). Load first with
    ''' CargarEncabezado to keep unchanged values.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Id As Integer)
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        With Distribuciones
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Tipo = _Tipo
            .Mes = _Mes
            .Fechahora = _FechaHora
            .Formapago = _FormaPago
            .Cheque = _Cheque
            .Entidad = _Entidad
            .Fechacobro = _FechaCobro
            .Origen = _Origen
            .Valor = _Valor
            .Devuelta = _Devuelta
            .Anulado = _Anulado
            .Consignacion = _Consignacion
            .Saldo_inicial = _SaldoInicial
            .Terminal = _Terminal
            .Espera = _Espera
            .ZONA = _Zona
            .FECHACREACION = _FechaCreacion
            .Save() 'Logica para Determinar si modifica o inserta
        End With
    End Sub

    ''' <summary>
    ''' Only Anulado is changed and saved; the row stays, and ValidarExistencia and ListarTodos
    ''' still find it.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As String)
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        With Distribuciones
            .LoadByPrimaryKey(Id) 'Cargamos la informacion con el id
            .Anulado = 1 'Le pasamos el dato a modificar
            .Save() 'Modificamos el registro
        End With
    End Sub

    ''' <summary>
    ''' True when loading by key yields at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        Distribuciones.LoadByPrimaryKey(Id) 'Buscamos el registro enviado
        If Distribuciones.RowCount > 0 Then 'Indica cuantos resultados hay
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ordered by id descending, so the highest id comes first; ToTable returns a separate copy of
    ''' the loaded rows.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        With Distribuciones
            .Query.AddOrderBy("id", WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Wrapping the text in % turns this into a contains search: "7" becomes "%7%".
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        With Distribuciones
            .Where.Numero.Value = String.Format("%{0}%", Numero) 'Definimos el campo por el cual vamos a realizar la busqueda
            .Where.Numero.Operator = WhereParameter.Operand.[Like] 'Definimos el operador
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load() 'Cargamos la informacion
            Return .DefaultView.ToTable() 'Devolvemos los datos
        End With
    End Function

    ''' <summary>
    ''' The argument goes to LoadByPrimaryKey, the same lookup ModificarEncabezado and Eliminar make
    ''' with their Id, so pass the row's key here. Every field is filled except _Id, which keeps
    ''' whatever value it had before.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As Integer)
        Dim Distribuciones As New TBLDISTRIBUCIONESPAGO 'Definimos la CapaDatos
        With Distribuciones
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Tipo = .Tipo
            _Mes = .Mes
            _FechaHora = .Fechahora
            _FormaPago = .Formapago
            _Cheque = .Cheque
            _Entidad = .Entidad
            _FechaCobro = .Fechacobro
            _Origen = .Origen
            _Valor = .Valor
            _Devuelta = .Devuelta
            _Anulado = .Anulado
            _Consignacion = .Consignacion
            _SaldoInicial = .Saldo_inicial
            _Terminal = .Terminal
            _Espera = .Espera
            _Zona = .ZONA
            _FechaCreacion = .FECHACREACION
        End With
    End Sub

    ''' <summary>
    ''' Delegates directly to TBLCUENTASXCOBRAR.Saldo with the same Nit and Mes; no distribution
    ''' data is read or changed.
    ''' </summary>
    Public Function Saldo(Nit As String, Mes As String) As Decimal
        Dim Cuenta As New TBLCUENTASXCOBRAR
        Return Cuenta.Saldo(Nit, Mes)
    End Function

    ''' <summary>
    ''' Runs the caller's SQL text, exactly as passed, through CargarDataTableGenerico under the
    ''' table name TBLCUENTASXCOBRAR and returns the resulting DataTable.
    ''' </summary>
    Public Function ObtenerCuentas(Sql As String) As DataTable
        Dim CXC As New TBLCUENTASXCOBRAR
        With CXC
            Return .CargarDataTableGenerico(Sql, "TBLCUENTASXCOBRAR")
        End With
    End Function

End Class
