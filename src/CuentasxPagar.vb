' Holds one accounts-payable header record in private fields and moves it between those fields and
' the TBLCUENTASXPAGAR entity from CapaDatos, which is built on the MyGeneration dOOdads library.
' To write, callers set the properties and then call InsertarEncabezado or one of the Modificar
' methods; each copies the fields into a fresh entity and calls Save. To read, callers call
' CargarEncabezado or ListarPorDocumento, which copy a loaded row back into the fields for reading
' through the properties. Each data method creates its own new entity, so between calls only the
' private fields keep state. The methods that use LoadByPrimaryKey identify a row by Numero, Mes
' and Nit together.
Imports CapaDatos

Public Class CuentasxPagar

  Private _Numero As String
  Private _Zona As String
  Private _Mes As String
  ''' <summary>
  ''' Eliminar sets this to 1 instead of removing the row; any other value comes from callers or
  ''' from loaded rows.
  ''' </summary>
  Private _Anulado As Int32
  Private _Nit As String
  Private _Fecha As Date
  Private _Vencimiento As Date
  Private _Vendedor As String
  Private _Valor As Decimal
  Private _SaldoInicioMes As Decimal
  Private _Debitos As Decimal
  Private _Creditos As Decimal
  Private _SaldoInicial As Decimal
  Private _CuentaContable As String
  Private _TasaCambio As Decimal
  Private _FechaCreacion As Date
  Private _Documento As String
  Private _Gasto As Int32

  Public Sub New()
  End Sub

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

  Public Property Anulado() As Int32
    Get
      Return _Anulado
    End Get
    Set(ByVal Value As Int32)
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

  Public Property FechaCreacion() As Date
    Get
      Return _FechaCreacion
    End Get
    Set(ByVal Value As Date)
      _FechaCreacion = Value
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

  Public Property Documento() As String
    Get
      Return _Documento
    End Get
    Set(ByVal Value As String)
      _Documento = Value
    End Set
  End Property

  Public Property Gasto() As Int32
    Get
      Return _Gasto
    End Get
    Set(ByVal Value As Int32)
      _Gasto = Value
    End Set
  End Property

  ''' <summary>
  ''' AddNew starts an empty row, and every field is copied into it before Save writes it. This
  ''' includes the key parts Numero, Mes and Nit, so they must already be set through the
  ''' properties.
  ''' </summary>
  Public Sub InsertarEncabezado()
    With New TBLCUENTASXPAGAR

      .AddNew()
      .Numero = _Numero
      .Mes = _Mes
      .Zona = _Zona
      .Anulado = _Anulado
      .Fecha = _Fecha
      .Nit = _Nit
      .Vencimiento = _Vencimiento
      .Documento = _Documento
      .Gasto = _Gasto
      .Valor = _Valor
      .Saldo_ini_mes = _SaldoInicioMes
      .Debitos = _Debitos
      .Creditos = _Creditos
      .Saldo_inicial = _SaldoInicial
      .Cuentacontable = _CuentaContable
      .TasaCambio = _TasaCambio
      .FECHACREACION = _FechaCreacion
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' The parameters pick the existing row by key, and the fields supply its new content. Numero and
  ''' Nit are overwritten with the field values, so this can also re-key the row, while Mes is not
  ''' reassigned and keeps the loaded value.
  ''' </summary>
  Public Sub ModificarEncabezado(ByVal Numero As String, ByVal Mes As String, ByVal Nit As String)
    With New TBLCUENTASXPAGAR
      .LoadByPrimaryKey(Numero, Mes, Nit)
      .Numero = _Numero
      .Zona = _Zona
      .Anulado = _Anulado
      .Fecha = _Fecha
      .Nit = _Nit
      .Vencimiento = _Vencimiento
      .Documento = _Documento
      .Gasto = _Gasto
      .Valor = _Valor
      .Saldo_ini_mes = _SaldoInicioMes
      .Debitos = _Debitos
      .Creditos = _Creditos
      .Saldo_inicial = _SaldoInicial
      .Cuentacontable = _CuentaContable
      .TasaCambio = _TasaCambio
      .FECHACREACION = _FechaCreacion
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Filters on Documento equal to the Numero argument and Mes equal to Mes, joined with AND in
  ''' Query.Load. The fields are then assigned to the entity's current row before Save. Numero and
  ''' Mes are not reassigned here.
  ''' </summary>
  Public Sub ModificarPorDocumento(ByVal Numero As String, ByVal Mes As String)
    With New TBLCUENTASXPAGAR
      .Where.Documento.Value = Numero
      .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Where.Mes.Value = Mes
      .Where.Mes.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Query.Load("AND")
      .Zona = _Zona
      .Anulado = _Anulado
      .Fecha = _Fecha
      .Nit = _Nit
      .Vencimiento = _Vencimiento
      .Documento = _Documento
      .Gasto = _Gasto
      .Valor = _Valor
      .Saldo_ini_mes = _SaldoInicioMes
      .Debitos = _Debitos
      .Creditos = _Creditos
      .Saldo_inicial = _SaldoInicial
      .Cuentacontable = _CuentaContable
      .TasaCambio = _TasaCambio
      .FECHACREACION = _FechaCreacion
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Voids the record instead of deleting it. The row is looked up by Referencia plus this object's
  ''' current Mes and Nit properties, not by parameters, so those two must be set beforehand.
  ''' </summary>
  Public Sub Eliminar(ByVal Referencia As String)
    With New TBLCUENTASXPAGAR
      .LoadByPrimaryKey(Referencia, Mes, Nit)
      .Anulado = 1
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Physical removal: MarkAsDeleted flags the loaded row and Save applies the deletion, unlike
  ''' Eliminar, which only sets Anulado.
  ''' </summary>
  Public Sub MarcarEliminar(ByVal Numero As String, ByVal Mes As String, ByVal Nit As String)
    With New TBLCUENTASXPAGAR
      .LoadByPrimaryKey(Numero, Mes, Nit)
      .MarkAsDeleted()
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Returns True when the key lookup loads at least one row and False when RowCount is 0.
  ''' </summary>
  Public Function ValidarExistencia(ByVal Numero As String, ByVal Mes As String, ByVal Nit As String) As Boolean
    With New TBLCUENTASXPAGAR
      .LoadByPrimaryKey(Numero, Mes, Nit)
      If (.RowCount > 0) Then
        Return True
      Else
        Return False
      End If
    End With
  End Function

  ''' <summary>
  ''' Returns every row, ordered by numero descending, as a DataTable copied from the entity's
  ''' default view.
  ''' </summary>
  Public Function ListarTodos() As DataTable
    With New TBLCUENTASXPAGAR
      .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
      .Query.Load()
      Return .DefaultView.ToTable
    End With
  End Function

  Public Function ListarPorNumero(ByVal Numero As String) As DataTable
    With New TBLCUENTASXPAGAR
      ' Wraps the argument in % wildcards for a match anywhere in the value. For example, "12"
      ' becomes "%12%", which matches both "12" and "A120".
      .Where.Numero.Value = String.Format("%{0}%", Numero)
      .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
      .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()
      Return .DefaultView.ToTable
    End With
  End Function

  ''' <summary>
  ''' Exact match on both Numero and Mes, unlike ListarPorNumero's wildcard search; results are
  ''' ordered by numero ascending.
  ''' </summary>
  Public Function ListarPorNumeroMes(ByVal Numero As String, ByVal Mes As String) As DataTable
    With New TBLCUENTASXPAGAR
      .Where.Numero.Value = Numero
      .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Where.Mes.Value = Mes
      .Where.Mes.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()
      Return .DefaultView.ToTable
    End With
  End Function

  ''' <summary>
  ''' Uses the same filter as ModificarPorDocumento, where the Numero argument is compared with
  ''' Documento, not with Numero.
  ''' </summary>
  Public Function ListarPorDocumento(ByVal Numero As String, ByVal Mes As String) As DataTable
    With New TBLCUENTASXPAGAR
      .Where.Documento.Value = Numero
      .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Where.Mes.Value = Mes
      .Where.Mes.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()

      ' Copies the entity's current row into the fields so the properties show it, while the
      ' returned table still holds every matching row. The _Numero and _Mes fields are left
      ' untouched.
      _Zona = .Zona
      _Anulado = .Anulado
      _Fecha = .Fecha
      _Nit = .Nit
      _Vencimiento = .Vencimiento
      _Documento = .Documento
      _Gasto = .Gasto
      _Valor = .Valor
      _SaldoInicioMes = .Saldo_ini_mes
      _Debitos = .Debitos
      _Creditos = .Creditos
      _SaldoInicial = .Saldo_inicial
      _CuentaContable = .Cuentacontable
      _TasaCambio = .TasaCambio
      _FechaCreacion = .FECHACREACION

      Return .DefaultView.ToTable
    End With
  End Function

  ''' <summary>
  ''' Fills every field from the row with this key, including Numero, Mes and Nit. A later
  ''' ModificarEncabezado with the same key then writes back the loaded values plus any property
  ''' edits made in between.
  ''' </summary>
  Public Sub CargarEncabezado(ByVal Numero As String, ByVal Mes As String, ByVal Nit As String)
    With New TBLCUENTASXPAGAR
      .LoadByPrimaryKey(Numero, Mes, Nit)
      _Numero = .Numero
      _Mes = .Mes
      _Zona = .Zona
      _Anulado = .Anulado
      _Fecha = .Fecha
      _Nit = .Nit
      _Vencimiento = .Vencimiento
      _Documento = .Documento
      _Gasto = .Gasto
      _Valor = .Valor
      _SaldoInicioMes = .Saldo_ini_mes
      _Debitos = .Debitos
      _Creditos = .Creditos
      _SaldoInicial = .Saldo_inicial
      _CuentaContable = .Cuentacontable
      _TasaCambio = .TasaCambio
      _FechaCreacion = .FECHACREACION
    End With
  End Sub

  ''' <summary>
  ''' Delegates the balance calculation for the given Nit and Mes to the entity's own Saldo method
  ''' and returns its result unchanged.
  ''' </summary>
  Public Function Saldo(ByVal Nit As String, ByVal Mes As String) As Decimal
    With New TBLCUENTASXPAGAR
      Return .Saldo(Nit, Mes)
    End With
  End Function

  ''' <summary>
  ''' Passes the SQL text exactly as given, with TBLCUENTASXPAGAR as the table name, to
  ''' CargarDataTableGenerico and returns the table it produces.
  ''' </summary>
  Public Function ObtenerCuentas(ByVal Sql As String) As DataTable
    With New TBLCUENTASXPAGAR
      Return .CargarDataTableGenerico(Sql, "TBLCUENTASXPAGAR")
    End With
  End Function
End Class
