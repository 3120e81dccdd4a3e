''' <summary>
''' Keeps one terminal's data and maps it to TBLTERMINALES, keyed by CODIGO. Each write or delete
''' opens a fresh data object and saves it at once. Cargar fills the fields that Modificar later
''' writes back. The list methods return new DataTables, sorted by code or by name.
''' </summary>
Public Class Terminales
    Private _CODIGO As String
    Private _NOMBRE As String
    Private _LOCALIDADDANE As String
    Private _BODEGA As String
    Private _CONSECUTIVO As String


    Public Property CODIGO() As String
        Get
            Return _CODIGO
        End Get
        Set(ByVal value As String)
            _CODIGO = value
        End Set
    End Property


    Public Property NOMBRE() As String
        Get
            Return _NOMBRE
        End Get
        Set(ByVal value As String)
            _NOMBRE = value
        End Set
    End Property


    Public Property LOCALIDADDANE() As String
        Get
            Return _LOCALIDADDANE
        End Get
        Set(ByVal value As String)
            _LOCALIDADDANE = value
        End Set
    End Property


    Public Property BODEGA() As String
        Get
            Return _BODEGA
        End Get
        Set(ByVal value As String)
            _BODEGA = value
        End Set
    End Property


    Public Property CONSECUTIVO() As String
        Get
            Return _CONSECUTIVO
        End Get
        Set(ByVal value As String)
            _CONSECUTIVO = value
        End Set
    End Property


    Public Sub Insertar()
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .AddNew()
            .CODIGO = _CODIGO
            .NOMBRE = _NOMBRE
            .LOCALIDADDANE = _LOCALIDADDANE
            .BODEGA = _BODEGA
            .CONSECUTIVO = _CONSECUTIVO
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' CODIGO is the key, so it only selects the row and is never changed; the _CODIGO field is not
    ''' used here.
    ''' </summary>
    Public Sub Modificar(ByVal CODIGO As String)
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .LoadByPrimaryKey(CODIGO)
            .NOMBRE = _NOMBRE
            .LOCALIDADDANE = _LOCALIDADDANE
            .BODEGA = _BODEGA
            .CONSECUTIVO = _CONSECUTIVO
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by key and deletes it on Save.
    ''' </summary>
    Public Sub Eliminar(ByVal CODIGO As String)
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .LoadByPrimaryKey(CODIGO)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when loading by key returns at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal CODIGO As String) As Boolean
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .LoadByPrimaryKey(CODIGO)
            If _TERMINAL.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Every terminal, ordered by CODIGO ascending.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Contains search: Codigo is wrapped in % for LIKE, so 12 matches A12B. An empty string
    ''' matches every non-null code, and any % or _ in the input act as wildcards.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The same contains search on NOMBRE, sorted by name.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Fills every field from the row with this key, ready for editing and Modificar.
    ''' </summary>
    Public Sub Cargar(ByVal CODIGO As String)
        Dim _TERMINAL As New CapaDatos.TBLTERMINALES
        With _TERMINAL
            .LoadByPrimaryKey(CODIGO)
            _CODIGO = .CODIGO
            _NOMBRE = .NOMBRE
            _LOCALIDADDANE = .LOCALIDADDANE
            _BODEGA = .BODEGA
            _CONSECUTIVO = .CONSECUTIVO
        End With
    End Sub
End Class
