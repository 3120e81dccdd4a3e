' Maps a code and name pair onto TBLPUCGRUPOS rows, creating a new dOOdads entity inside every
' method so no database state is kept between calls. Callers set Codigo and Nombre before
' Insertar, or Nombre before Modificar; CargarGrupo fills both fields from a stored row. The
' Listar functions return tables filtered by substring or prefix and sorted for display.
Imports System.Web
Imports System.Data

Public Class PucGrupos
    Private _Codigo As String
    Private _Nombre As String


    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    ''' <summary>
    ''' Inserts a new row keyed by the current code with the current name.
    ''' </summary>
    Public Sub Insertar()
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .AddNew()

            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Updates only NOMBRE of the row with the given code; the _Codigo field is not used and the
    ''' key itself is never changed.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .LoadByPrimaryKey(Codigo)

            .NOMBRE = _Nombre

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Removes the row with this code through MarkAsDeleted followed by Save.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the primary key lookup returns at least one row, False when it finds none.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        objgrupos.LoadByPrimaryKey(Codigo)
        If objgrupos.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' All groups ordered by name rather than by code.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Substring search on the code: "5" becomes "%5%", which finds 5 and also 15.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Substring search on the name, sorted by name.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Prefix search: "Ing" becomes "Ing%"; the result is the view's underlying Table rather than a
    ''' ToTable result.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Reads the matching row with an equality filter on CODIGO and copies its code and name into
    ''' the fields.
    ''' </summary>
    Public Sub CargarGrupo(ByVal Codigo As String)
        Dim objgrupos As New CapaDatos.TBLPUCGRUPOS
        With objgrupos
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
        End With
    End Sub


End Class
