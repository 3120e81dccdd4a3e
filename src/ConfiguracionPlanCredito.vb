' Holds one credit plan configuration in memory and moves it to and from the TBLCONFIGPLANCREDITO
' table through its dOOdads entity. Callers fill the properties and call Insertar or Modificar, or
' call CargarEncabezado to fill the properties from a stored row. Eliminar and ValidarExistencia
' work on the key alone. The Listar functions return search results as DataTables. Each method
' builds its own entity instance, so only the private fields carry state between calls.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class ConfiguracionPlanCredito

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _Interes As Decimal
    Public Property Interes() As Decimal
        Get
            Return _Interes
        End Get
        Set(ByVal Value As Decimal)
            _Interes = Value
        End Set
    End Property

    Private _InteresMora As Decimal
    Public Property InteresMora() As Decimal
        Get
            Return _InteresMora
        End Get
        Set(ByVal Value As Decimal)
            _InteresMora = Value
        End Set
    End Property

    Private _CuentaBanco As String
    Public Property CuentaBanco() As String
        Get
            Return _CuentaBanco
        End Get
        Set(ByVal Value As String)
            _CuentaBanco = Value
        End Set
    End Property

    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property

    Private _Vendedor As String
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Value As String)
            _Vendedor = Value
        End Set
    End Property

    Private _Meses As Decimal
    Public Property Meses() As Decimal
        Get
            Return _Meses
        End Get
        Set(ByVal Value As Decimal)
            _Meses = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes every in-memory field as a new row. AddNew only stages the row inside the entity, and
    ''' nothing reaches the table until Save runs.
    ''' </summary>
    Public Sub Insertar()

        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO

        With ConfigPlanCredito
            .AddNew() 'Agrega un nuevo registro
            .Codigo = _Codigo
            .Nombre = _Nombre
            .Interes = _Interes
            .InteresMora = _InteresMora
            .CuentaBanco = _CuentaBanco
            .CuentaContable = _CuentaContable
            .Vendedor = _Vendedor
            .Meses = _Meses

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Numero only locates the row. Codigo is also overwritten from _Codigo, so when the two differ
    ''' the stored code ends up as whatever _Codigo holds.
    ''' </summary>
    Public Sub Modificar(ByVal Numero As String)


        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO

        With ConfigPlanCredito
            .LoadByPrimaryKey(Numero)
            .Codigo = _Codigo
            .Nombre = _Nombre
            .Interes = _Interes
            .InteresMora = _InteresMora
            .CuentaBanco = _CuentaBanco
            .CuentaContable = _CuentaContable
            .Vendedor = _Vendedor
            .Meses = _Meses
            .Save()
        End With


    End Sub

    ''' <summary>
    ''' MarkAsDeleted flags the row loaded for key Numero, and Save then issues the delete against
    ''' the table.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)


        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO
        With ConfigPlanCredito
            .LoadByPrimaryKey(Numero)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Returns True when the primary-key load brings back at least one row, and False when no row
    ''' has key Numero.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO

        With ConfigPlanCredito
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then Return True Else Return False
        End With

    End Function

    ''' <summary>
    ''' Loads the whole table ordered by Codigo ascending and returns a standalone DataTable copy of
    ''' the entity's default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable

        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO

        With ConfigPlanCredito

            .Query.AddOrderBy("Codigo", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Runs a substring search on Codigo. The integer is placed between % wildcards for a LIKE
    ''' comparison, so Numero 12 becomes "%12%" and matches codes such as 12, 120 or A312, sorted by
    ''' Codigo.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As Integer) As DataTable

        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO

        With ConfigPlanCredito

            .Where.Codigo.Value = String.Format("%{0}%", Numero)
            .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("Codigo", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Applies the same %value% LIKE pattern as ListarPorNumero to Nombre, so "casa" matches any
    ''' name containing it. Results are sorted by Vendedor ascending.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO

        With ConfigPlanCredito

            .Where.Nombre.Value = String.Format("%{0}%", Nombre)
            .Where.Nombre.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("Vendedor", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Uses an exact Equal match on Codigo, unlike the wildcard searches above, and copies the
    ''' loaded row's columns into the private fields. A later Modificar then writes the same values
    ''' back unless properties change in between.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)

        Dim ConfigPlanCredito As New TBLCONFIGPLANCREDITO
        With ConfigPlanCredito

            .Where.Codigo.Value = Numero
            .Where.Codigo.Operator = WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .Codigo
            _Nombre = .Nombre
            _Interes = .Interes
            _InteresMora = .InteresMora
            _CuentaBanco = .CuentaBanco
            _CuentaContable = .CuentaContable
            _Vendedor = .Vendedor
            _Meses = .Meses


        End With


    End Sub

End Class
