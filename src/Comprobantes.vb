' Reads and writes rows of the TblComprobantes table, where each row is a code, a name and an
' identifier. The three properties carry the values: callers set them, or fill them with
' CargarComprobante, before Insertar or Modificar copies them into a data-layer object and saves
' it. Each method creates its own CapaDatos.TblComprobantes instance, so calls share no database
' state, and the search methods return DataTables sorted by code or by name.
Imports MyGeneration.dOOdads

Public Class Comprobantes

    Private _Codigo As String
    Private _Nombre As String
    Private _Identificador As String

    Public Sub Insertar()

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .IDENTIFICADOR = _Identificador
        End With

        tabla.Save()

    End Sub

    ''' <summary>
    ''' The Codigo argument picks the row. Only the name and the identifier are replaced, so the
    ''' stored code stays the same and _Codigo is not used.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .IDENTIFICADOR = _Identificador
        End With

        tabla.Save()

    End Sub

    Public Sub Eliminar(ByVal Codigo As String)

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            .LoadByPrimaryKey(Codigo)
            ' The row is only flagged here, and the DELETE is issued when Save runs below.
            .MarkAsDeleted()
        End With

        tabla.Save()

    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean

        Dim tabla As New CapaDatos.TblComprobantes

        tabla.LoadByPrimaryKey(Codigo)

        ' A code with no matching row leaves RowCount at zero, which gives False.
        If tabla.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    Public Function ListarTodos() As DataTable

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        ' ToTable returns a new DataTable built from the default view, separate from the
        ' data-layer object.
        Return tabla.DefaultView.ToTable

    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            ' This is a contains search: "01" becomes "%01%". Any % or _ in the input also acts as
            ' a wildcard, and an empty string matches every non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        Return tabla.DefaultView.ToTable

    End Function


    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        Return tabla.DefaultView.ToTable

    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            ' This is a prefix search: "F" becomes "F%" and matches only names that start with F.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        ' This returns the view's underlying table itself, where the other listings return a copy
        ' made with ToTable.
        Return tabla.DefaultView.Table

    End Function


    Public Sub CargarComprobante(ByVal Codigo As String)

        Dim tabla As New CapaDatos.TblComprobantes

        With tabla
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load()
            ' The fields take their values from the row the table is positioned on after Load,
            ' replacing the current property values.
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Identificador = .IDENTIFICADOR
        End With

    End Sub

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

    Public Property Identificador() As String
        Get
            Return _Identificador
        End Get
        Set(ByVal Value As String)
            _Identificador = Value
        End Set
    End Property

End Class
