' Keeps one subgroup record in five private string fields and moves it to and from the
' TBLSUBGRUPOS table. Callers set the properties and then call Insertar or Modificar, or call
' CargarSubGrupo and then read the properties. Each method creates its own TBLSUBGRUPOS object, so
' no database state carries over between calls; only the five fields do. Eliminar and
' ValidarExistencia work from the code argument alone, and the four list methods return rows
' ordered by CODIGO or NOMBRE.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class SubGrupos

#Region "Atributos"

    Private _Codigo As String
    Private _Nombre As String
    Private _Departamento As String
    Private _Grupo As String
    ''' <summary>
    ''' Stored in the CCOSTOS column, whose name differs from the property name, unlike the other
    ''' four fields.
    ''' </summary>
    Private _CentroCosto As String

#End Region

#Region "Propiedades"

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Valor As String)
            _Codigo = Valor
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Valor As String)
            _Nombre = Valor
        End Set
    End Property

    Public Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(ByVal Valor As String)
            _Departamento = Valor
        End Set
    End Property

    Public Property Grupo() As String
        Get
            Return _Grupo
        End Get
        Set(ByVal Valor As String)
            _Grupo = Valor
        End Set
    End Property

    Public Property CentroCosto() As String
        Get
            Return _CentroCosto
        End Get
        Set(ByVal Valor As String)
            _CentroCosto = Valor
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Adds a single new row from all five fields, with _Codigo as its code, and writes it at once
    ''' with Save.
    ''' </summary>
    Public Sub Insertar()
        Dim obj As New TBLSUBGRUPOS
        With obj
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .DEPARTAMENTO = _Departamento
            .GRUPO = _Grupo
            .CCOSTOS = _CentroCosto
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The row is found by the Codigo argument, not by _Codigo, and CODIGO is not assigned, so a
    ''' row's code is never changed here; the other four columns take the current property values.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim obj As New TBLSUBGRUPOS
        With obj
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .DEPARTAMENTO = _Departamento
            .GRUPO = _Grupo
            .CCOSTOS = _CentroCosto
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Loads the row by key, marks it deleted, and Save sends the delete; the private fields of
    ''' this object are left unchanged.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim obj As New TBLSUBGRUPOS
        With obj
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when LoadByPrimaryKey brought back at least one row for the given code.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim obj As New TBLSUBGRUPOS
        obj.LoadByPrimaryKey(Codigo)
        If obj.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim obj As New TBLSUBGRUPOS
        With obj
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            ' Load("AND") joins any where parameters with AND; none are set here, so the whole
            ' table is read, sorted by CODIGO in the query.
            .Query.Load("AND")
            ' ToTable copies the default view into a new DataTable, so the caller gets rows
            ' separate from obj.
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim obj As New TBLSUBGRUPOS
        With obj
            ' Wildcards on both sides match any code that contains the text, so "01" becomes
            ' "%01%" and matches "A010". An empty argument gives "%%", which matches every
            ' non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim obj As New TBLSUBGRUPOS
        With obj
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim obj As New TBLSUBGRUPOS
        With obj
            ' Only a trailing wildcard, so "A" becomes "A%" and matches names that start with A.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' Returns the view's underlying table itself rather than a copy; the rows are still in
            ' NOMBRE order because the query did the sorting.
            Return .DefaultView.Table
        End With
    End Function

    Public Sub CargarSubGrupo(ByVal Codigo As String)
        Dim obj As New TBLSUBGRUPOS
        With obj
            ' Exact match on CODIGO; the current row's columns are then copied into the five
            ' fields and replace whatever the properties held.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load("AND")
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Departamento = .DEPARTAMENTO
            _Grupo = .GRUPO
            _CentroCosto = .CCOSTOS
        End With
    End Sub

#End Region

End Class
