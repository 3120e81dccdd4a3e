' Maps the TBLCONFIGPLANSEPARE table from CapaDatos onto a plain object whose four private fields
' hold one configuration row. Insertar and Modificar copy those fields into a fresh dOOdads entity
' and save it, and CargarEncabezado copies a stored row back into them. Each method creates its
' own entity, so nothing on the database side carries over between calls. Callers must set the
' properties before saving, or call CargarEncabezado before reading them. The listing methods
' return detached DataTable copies sorted in ascending order.
Imports CapaDatos

Public Class ConfiguracionPlanSepare

    ''' <summary>
    ''' Key of the configuration row; here the caller sets it, and Insertar writes it explicitly.
    ''' </summary>
    Dim _Id As Integer
    Dim _CuentaBanco As String
    Dim _CuentaContable As String
    Dim _Vendedor As String

    Public Sub New()

    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property CuentaBanco() As String
        Get
            Return _CuentaBanco
        End Get
        Set(ByVal value As String)
            _CuentaBanco = value
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal value As String)
            _CuentaContable = value
        End Set
    End Property

    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal value As String)
            _Vendedor = value
        End Set
    End Property


    ''' <summary>
    ''' Adds one row with all four fields, including Id, and saves it at once; call
    ''' ValidarExistencia first to learn whether the Id is already taken.
    ''' </summary>
    Public Sub Insertar()
        With New TBLCONFIGPLANSEPARE
            .AddNew()
            .Id = _Id
            .CuentaBanco = _CuentaBanco
            .CuentaContable = _CuentaContable
            .Vendedor = _Vendedor
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Numero goes through CInt, so "5" loads row 5 and non-numeric text throws before any database
    ''' work; the stored Id itself is never changed, only the three other columns.
    ''' </summary>
    Public Sub Modificar(ByVal Numero As String)
        With New TBLCONFIGPLANSEPARE
            .LoadByPrimaryKey(CInt(Numero))
            .CuentaBanco = _CuentaBanco
            .CuentaContable = _CuentaContable
            .Vendedor = _Vendedor
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the primary-key lookup returned at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New TBLCONFIGPLANSEPARE
            .LoadByPrimaryKey(CInt(Numero))
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        With New TBLCONFIGPLANSEPARE
            .Query.AddOrderBy(TBLCONFIGPLANSEPARE.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The number becomes a LIKE pattern, so 12 turns into "%12%" and matches Ids such as 12, 112
    ''' or 120, sorted ascending.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As Integer) As DataTable
        With New TBLCONFIGPLANSEPARE
            .Where.Id.Value = String.Format("%{0}%", Numero)
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLCONFIGPLANSEPARE.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Matches the given text anywhere inside the Vendedor column with the same %text% pattern, and
    ''' sorts by Vendedor.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        With New TBLCONFIGPLANSEPARE
            .Where.Vendedor.Value = String.Format("%{0}%", Nit)
            .Where.Vendedor.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLCONFIGPLANSEPARE.ColumnNames.Vendedor, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Selects by Id equality instead of LoadByPrimaryKey, then copies the row the entity is
    ''' positioned on after Load into the four fields.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As Integer)
        With New TBLCONFIGPLANSEPARE
            .Where.Id.Value = Numero
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Id = .Id
            _CuentaBanco = .CuentaBanco
            _CuentaContable = .CuentaContable
            _Vendedor = .Vendedor
        End With
    End Sub

End Class
