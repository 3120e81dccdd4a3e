' Moves one record of the TBLCIERRESCAJA table between the private fields below and the database
' through a dOOdads entity. Every method creates its own fresh TBLCIERRESCAJA, so no database
' state carries over between calls; the only shared state is the fields. Insertar and Modificar
' write the fields out, CargarCierreCaja reads them back in, and the Listar methods return
' filtered, sorted DataTables.
#Region "Imports..."
Imports MyGeneration.dOOdads

Imports CapaDatos
#End Region

Public Class CierresCaja

#Region "Variables Locales"
    ''' <summary>
    ''' Set only through its property; none of the database methods below read or write this field.
    ''' </summary>
    Private _Id As Int32
    Private _Terminal As String
    Private _Inicial As String
    Private _Final As String
    Private _FechaInicial As DateTime
    Private _FechaFinal As DateTime
    Private _Usuario As String
    Private _Vendedor As String
    Private _ValorBase As Decimal
#End Region

#Region "ListaValores"

    Public Property Id() As Int32
        Get
            Return _Id
        End Get
        Set(ByVal Valor As Int32)
            _Id = Valor
        End Set
    End Property
   

    Public Property Terminal() As String
        Get
            Return _Terminal
        End Get
        Set(ByVal Valor As String)
            _Terminal = Valor
        End Set
    End Property

    Public Property Inicial() As String
        Get
            Return _Inicial
        End Get
        Set(ByVal Valor As String)
            _Inicial = Valor
        End Set
    End Property
    Public Property Final() As String
        Get
            Return _Final
        End Get
        Set(ByVal Valor As String)
            _Final = Valor
        End Set
    End Property

    Public Property FechaInicial() As DateTime
        Get
            Return _FechaInicial
        End Get
        Set(ByVal Valor As DateTime)
            _FechaInicial = Valor
        End Set
    End Property

    Public Property FechaFinal() As DateTime
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Valor As DateTime)
            _FechaFinal = Valor
        End Set
    End Property

    Public Property Usuario() As String
        Get
            Return _Usuario
        End Get
        Set(ByVal Valor As String)
            _Usuario = Valor
        End Set
    End Property
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Valor As String)
            _Vendedor = Valor
        End Set
    End Property
    Public Property ValorBase() As Decimal
        Get
            Return _ValorBase
        End Get
        Set(ByVal Valor As Decimal)
            _ValorBase = Valor
        End Set
    End Property

#End Region

    Public Sub Insertar()
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            ' AddNew appends an empty row to the entity, which the assignments fill and Save
            ' writes; Id is not copied into the record.
            .AddNew()
            .Terminal = _Terminal
            .Inicial = _Inicial
            .Final = _Final
            .Fecha_inicial = _FechaInicial
            .Fecha_final = _FechaFinal
            .Usuario = _Usuario
            .Vendedor = _Vendedor
            .Valor_base = _ValorBase
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The text parameter is converted with CInt and used as the primary key, not matched against
    ''' the terminal column, so non-numeric text throws InvalidCastException; the terminal column
    ''' itself is left unchanged.
    ''' </summary>
    Public Sub Modificar(ByVal Terminal As String)
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            .LoadByPrimaryKey(CInt(Terminal))
            .Inicial = _Inicial
            .Final = _Final
            .Fecha_inicial = _FechaInicial
            .Inicial = _Inicial
            .Fecha_final = _FechaFinal
            .Usuario = _Usuario
            .Vendedor = _Vendedor
            .Valor_base = _ValorBase
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Terminal As String)
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            ' The same key conversion as in Modificar; MarkAsDeleted flags the loaded row so that
            ' Save removes it.
            .LoadByPrimaryKey(CInt(Terminal))
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            .LoadByPrimaryKey(Id)
            ' True when the key lookup loaded at least one row, False otherwise.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            .Query.AddOrderBy("Id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            ' No Where conditions are set, so the load returns every row, sorted ascending by Id.
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorTerminal(ByVal Terminal As String) As DataTable
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            ' The text is wrapped in wildcards, so "01" becomes "%01%" and matches any terminal
            ' containing 01; an empty string gives "%%", which matches every non-null terminal.
            .Where.Terminal.Value = String.Format("%{0}%", Terminal)
            .Where.Terminal.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("terminal", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorFinal(ByVal Nombre As String) As DataTable
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            ' The same containment match as ListarPorTerminal, applied to the final column and
            ' sorted by it.
            .Where.Final.Value = String.Format("%{0}%", Nombre)
            .Where.Final.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("final", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            ' Only a trailing wildcard is added, so "B" becomes "B%" and matches only final values
            ' that start with B.
            .Where.Final.Value = String.Format("{0}%", Nombre)
            .Where.Final.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("final", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' Returns the view's underlying table itself, where the other list methods return a
            ' copy made with ToTable.
            Return .DefaultView.Table
        End With
    End Function

    Public Sub CargarCierreCaja(ByVal Terminal As String)
        Dim Registro As New TBLCIERRESCAJA
        With Registro
            ' Exact equality on the terminal column, unlike the LIKE searches above.
            .Where.Terminal.Value = Terminal
            .Where.Terminal.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load("AND")
            ' When nothing matches, the method returns with every field still holding its previous
            ' value, so the fields alone don't show whether a row was found.
            If .RowCount = 0 Then Exit Sub

            ' The values come from the entity's current row after the load; Id is not filled.
            _Terminal = .Terminal
            _Inicial = .Inicial
            _Final = .Final
            _FechaInicial = .Fecha_inicial
            _Inicial = .Inicial
            _FechaFinal = .Fecha_final
            _Usuario = .Usuario
            _Vendedor = .Vendedor
            _ValorBase = .Valor_base
        End With
    End Sub
End Class
