' Maps a restaurant zone (code, name, order) to TBLZONASRESTAURANTES rows. Properties are set
' before Insertar or Modificar, and CargarGrupo fills them back from a stored row.
' ValidarExistencia and Eliminar work by primary key. The searches return DataTables matched by
' code substring, name substring or name prefix.
Imports CapaDatos
Public Class ZonasRestaurantes
    Private _Codigo As String
    Private _Nombre As String
    Private _Orden As Integer
    Property Codigo() As String
        Get
            Return (_Codigo)
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property
    Property Nombre() As String
        Get
            Return (_Nombre)
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    Property Orden() As Integer
        Get
            Return (_Orden)
        End Get
        Set(ByVal Value As Integer)
            _Orden = Value
        End Set
    End Property
    Sub Insertar()
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .ORDEN = _Orden
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The code is only the lookup key and is never rewritten; only the name and the order change.
    ''' </summary>
    Sub Modificar(ByVal Codigo As String)
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .ORDEN = _Orden
            .Save()
        End With
    End Sub
    Sub Eliminar(ByVal Codigo As String)
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub
    Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .LoadByPrimaryKey(Codigo)
            ' A primary-key load yields zero or one row, so this is a plain existence test.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
    Function ListarTodos() As DataTable
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
    Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            ' This is a contains search on the code. An empty string becomes "%%" and returns
            ' every non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
    Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Unlike ListarPorNombre, the pattern has no leading %, so it matches names that start with
    ''' the text. For example, "B" finds "Bar" and "Barra" but not "Cabina".
    ''' </summary>
    Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim zonasRes As New TBLZONASRESTAURANTES
        With zonasRes
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' DefaultView.Table returns the view's source table itself, whereas the other listings
            ' return a new copy made by ToTable.
            Return .DefaultView.Table
        End With
    End Function
    ''' <summary>
    ''' Loads by exact code through a Where filter and copies the current row into the fields, so
    ''' the properties show the stored zone.
    ''' </summary>
    Sub CargarGrupo(ByVal Codigo As String)
        Dim miGrupo As New TBLZONASRESTAURANTES
        With miGrupo
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load("AND")
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Orden = .ORDEN
        End With
    End Sub
End Class
