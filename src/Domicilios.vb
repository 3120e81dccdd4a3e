' Keeps one domicile record in the three properties and moves it to and from the table through the
' TBLDOMICILIOS entity from CapaDatos. Insertar and Modificar write the fields out, and
' CargarDomicilio fills them back in. Every method builds its own fresh entity, so the three
' fields are the only state carried from one call to the next. Callers set the properties before
' Insertar or Modificar, and read them after CargarDomicilio. The listing methods return
' DataTables ordered by code or name and never touch the fields.
Imports CapaDatos
Imports MyGeneration.dOOdads


Public Class Domicilios

#Region "Propiedades"

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

#End Region


#Region "Metodos"

    ''' <summary>
    ''' Adds a new row from all three fields, the code included, and saves it in one step.
    ''' </summary>
    Public Sub Insertar()
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .VALOR = _Valor

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Looks up the row by the given code and overwrites only name and value; _Codigo is not
    ''' written, so the key cannot be changed here.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .VALOR = _Valor

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' MarkAsDeleted only flags the loaded row; the delete reaches the database on the following
    ''' Save.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the primary-key lookup loaded at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim oDom As New TBLDOMICILIOS
        oDom.LoadByPrimaryKey(Codigo)
        If oDom.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Wraps the text in % on both sides, so a LIKE search for "12" matches any code containing 12,
    ''' such as "A120".
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Uses only a trailing %, so "M" matches names that start with M. Returns the view's own Table
    ''' rather than a ToTable copy as the other lists do.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function


    ''' <summary>
    ''' Filters by exact code, then copies the entity's current row into the three fields,
    ''' overwriting whatever the caller had set.
    ''' </summary>
    Public Sub CargarDomicilio(ByVal Codigo As String)
        Dim oDom As New TBLDOMICILIOS
        With oDom
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load()
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Valor = .VALOR
        End With
    End Sub

#End Region

End Class
