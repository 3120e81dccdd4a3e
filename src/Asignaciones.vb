' Holds one assignment's code, name and percentage and moves them to and from the TBLASIGNACIONES
' table through the dOOdads entity of that name. Each method builds its own fresh entity, so the
' three properties are the only state shared between calls. Callers set them before Insertar or
' Modificar, and CargarAsignacion fills them from a stored row. The listing methods only return
' DataTables and leave the properties untouched.
Imports System.Data
Imports CapaDatos

Public Class Asignaciones

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _Porcentaje As Decimal
    Public Property Porcentaje() As Decimal
        Get
            Return _Porcentaje
        End Get
        Set(ByVal Value As Decimal)
            _Porcentaje = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates one new row from the three properties and writes it on Save. ValidarExistencia can
    ''' be called first, since CODIGO is the key that LoadByPrimaryKey looks up elsewhere.
    ''' </summary>
    Public Sub Insertar()

        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .AddNew()
            .CODIGO = Me.Codigo
            .NOMBRE = Me.Nombre
            .PORCENTAJE = Me.Porcentaje
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' The row is located by the Codigo argument, not the Codigo property. Only name and percentage
    ''' are overwritten, so the stored code never changes here.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = Me.Nombre
            .PORCENTAJE = Me.Porcentaje
            .Save()
        End With

    End Sub

    Public Sub Eliminar(ByVal Codigo As String)
        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .LoadByPrimaryKey(Codigo)
            ' MarkAsDeleted only flags the loaded row; the delete reaches the database when Save
            ' runs.
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean

        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .LoadByPrimaryKey(Codigo)
            ' True when the key lookup loaded at least one row.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function

    Public Function ListarTodos() As DataTable
        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .Query.AddOrderBy(TBLASIGNACIONES.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            ' Wrapping the text in % gives a contains match: "01" becomes "%01%", which matches
            ' both "010" and "A01".
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLASIGNACIONES.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLASIGNACIONES.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            ' Only a trailing % is added, so this is a prefix match: "B" becomes "B%" and matches
            ' names starting with B.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLASIGNACIONES.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' Returns the loaded table itself, while the other listing methods return a new table
            ' built from the view.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Filters on exact code equality and copies the current row into the properties. CStr and CDec
    ''' throw if a column holds a null.
    ''' </summary>
    Public Sub CargarAsignacion(ByVal Codigo As String)
        Dim dtAsignacion As New TBLASIGNACIONES
        With dtAsignacion
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            Me.Codigo = CStr(.CODIGO)
            Me.Nombre = CStr(.NOMBRE)
            Me.Porcentaje = CDec(.PORCENTAJE)
        End With
    End Sub

End Class
