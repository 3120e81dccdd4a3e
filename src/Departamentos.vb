' Keeps a department's Codigo and Nombre in two private fields and maps them to the
' TBLDEPARTAMENTOS entity, with each data method opening its own new entity. Insertar and
' Modificar write the fields to the table, and CargarDepartamento reads them back. The Listar
' methods return DataTables, and the text searches use LIKE patterns.
Imports CapaDatos

Public Class Departamentos

  Private _Codigo As String
  Private _Nombre As String

  Public Sub New()
  End Sub

  Public Property Codigo() As String
    Get
      Return _Codigo
    End Get
    Set(ByVal Value As String)
      _Codigo = Value
    End Set
  End Property

  Public Property Nombre() As String
    Get
      Return _Nombre
    End Get
    Set(ByVal Value As String)
      _Nombre = Value
    End Set
  End Property

  Public Sub Insertar()
    With New TBLDEPARTAMENTOS

      .AddNew()
      .CODIGO = _Codigo
      .NOMBRE = _Nombre
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Loads the row by the given Codigo and replaces only Nombre, so this method never changes a
  ''' department's code.
  ''' </summary>
  Public Sub Modificar(ByVal Codigo As String)
    With New TBLDEPARTAMENTOS
      .LoadByPrimaryKey(Codigo)
      .NOMBRE = _Nombre
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Deletes the row outright: MarkAsDeleted flags it and Save applies the deletion.
  ''' </summary>
  Public Sub Eliminar(ByVal Codigo As String)
    With New TBLDEPARTAMENTOS
      .LoadByPrimaryKey(Codigo)
      .MarkAsDeleted()
      .Save()
    End With
  End Sub

  Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
    With New TBLDEPARTAMENTOS
      .LoadByPrimaryKey(Codigo)
      If (.RowCount > 0) Then
        Return True
      Else
        Return False
      End If
    End With
  End Function

  Public Function ListarTodos() As DataTable
    With New TBLDEPARTAMENTOS
      .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()
      Return .DefaultView.ToTable
    End With
  End Function

  ''' <summary>
  ''' Matches the code anywhere in the value; for example, "5" becomes "%5%" and matches "05" and
  ''' "50".
  ''' </summary>
  Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
    With New TBLDEPARTAMENTOS
      .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
      .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
      .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()
      Return .DefaultView.ToTable
    End With
  End Function

  Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
    With New TBLDEPARTAMENTOS
      .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
      .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
      .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()
      Return .DefaultView.ToTable
    End With
  End Function

  ''' <summary>
  ''' Prefix match: "A" becomes "A%", so only names starting with A are returned. It returns
  ''' DefaultView.Table, the view's underlying table, rather than a ToTable copy.
  ''' </summary>
  Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
    With New TBLDEPARTAMENTOS
      .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
      .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
      .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
      .Query.Load()
      Return .DefaultView.Table
    End With
  End Function

  ''' <summary>
  ''' Loads through an equality filter rather than LoadByPrimaryKey, then copies CODIGO and NOMBRE
  ''' from the entity's current row into the fields.
  ''' </summary>
  Public Sub CargarDepartamento(ByVal Codigo As String)
    With New TBLDEPARTAMENTOS
      .Where.CODIGO.Value = Codigo
      .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
      .Query.Load("AND")
      _Codigo = .CODIGO
      _Nombre = .NOMBRE
    End With
  End Sub
End Class
