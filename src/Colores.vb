' Reads and writes rows of the TBLCOLORES table, where each row is a code, a name and an
' assignment. Callers set the three properties, or fill them with CargarColores, before calling
' Insertar or Modificar, which copy the private fields into a data-layer object and save it. Each
' method makes its own CapaDatos.TBLCOLORES instance, so no database state carries over between
' calls. The search methods return DataTables sorted by code or by name.
Imports MyGeneration.dOOdads

Public Class Colores

    Private _Codigo As String
    Private _Nombre As String
    Private _Asignacion As String

    Public Sub Insertar()

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .ASIGNACION = _Asignacion
        End With

        tabla.Save()

    End Sub

    ''' <summary>
    ''' The Codigo argument picks the row to update. Only the name and the assignment are
    ''' overwritten, so the stored code never changes and _Codigo is not used here.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .ASIGNACION = _Asignacion
        End With

        tabla.Save()

    End Sub

    Public Sub Eliminar(ByVal Codigo As String)

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            .LoadByPrimaryKey(Codigo)
            ' MarkAsDeleted only flags the loaded row; the delete reaches the database when Save
            ' runs below.
            .MarkAsDeleted()
        End With

        tabla.Save()

    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean

        Dim tabla As New CapaDatos.TBLCOLORES

        tabla.LoadByPrimaryKey(Codigo)

        ' LoadByPrimaryKey leaves zero rows when no color has that code, and the count tests
        ' exactly that.
        If tabla.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    Public Function ListarTodos() As DataTable

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        ' DataView.ToTable returns a new DataTable copied from the view, not the data-layer
        ' object's own table.
        Return tabla.DefaultView.ToTable

    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            ' Wrapping the text in % makes a contains search: "AZ" becomes "%AZ%". A % or _ typed
            ' by the user also acts as a LIKE wildcard, and an empty string gives "%%", which
            ' matches every non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        Return tabla.DefaultView.ToTable

    End Function


    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        Return tabla.DefaultView.ToTable

    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            ' Only a trailing % is added, so this is a prefix search: "R" becomes "R%" and matches
            ' names that start with R.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load()
        End With

        ' Unlike the other listings, this returns the view's underlying table itself instead of a
        ' copy.
        Return tabla.DefaultView.Table

    End Function


    Public Sub CargarColores(ByVal Codigo As String)

        Dim tabla As New CapaDatos.TBLCOLORES

        With tabla
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load()
            ' The values come from the row the table is positioned on after Load, and they
            ' overwrite whatever the properties held before.
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Asignacion = .ASIGNACION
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

    Public Property Asignacion() As String
        Get
            Return _Asignacion
        End Get
        Set(ByVal Value As String)
            _Asignacion = Value
        End Set
    End Property

End Class
