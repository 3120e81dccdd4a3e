' Keeps one product line (code and name) in two private fields and persists it to TBLLINEAS
' through the CapaDatos entity. Insertar writes a new row from the fields, CargarLinea fills them
' from a stored row, and Modificar writes the name back under a given code. Every call uses a
' fresh entity, so the two fields are the only state shared between calls. The list functions
' return DataTables sorted by name or by code.
Imports System.Data
Imports CapaDatos

Public Class Lineas

#Region "Propiedades"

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

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Both fields should be set before this call, since the entity copies whatever _Codigo and
    ''' _Nombre hold, including Nothing.
    ''' </summary>
    Public Sub Insertar()
        With New TBLLINEAS
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Only NOMBRE is written; the code passed in selects the row and is never changed.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        With New TBLLINEAS
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Codigo As String)
        With New TBLLINEAS
            .LoadByPrimaryKey(Codigo)
            ' The row is flagged for deletion here and removed from TBLLINEAS only when Save runs.
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        With New TBLLINEAS
            .LoadByPrimaryKey(Codigo)
            ' True exactly when the code lookup finds a row, because a primary key matches at most
            ' one.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        With New TBLLINEAS
            ' Ascending by name; ToTable below hands back a detached copy of the loaded rows.
            .Query.AddOrderBy(TBLLINEAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        With New TBLLINEAS
            ' Contains match on the code, for example "3" becomes "%3%" and matches "03" or "310".
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLLINEAS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        With New TBLLINEAS
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLLINEAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        With New TBLLINEAS
            ' A trailing % alone makes this a starts-with search: "M" becomes "M%".
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLLINEAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' Returns the entity's underlying table, not the copy that ToTable makes in the other
            ' lists.
            Return .DefaultView.Table
        End With
    End Function

    Public Sub CargarLinea(ByVal Codigo As String)

        With New TBLLINEAS
            ' The equality filter loads the matching row, whose code and name are then copied into
            ' the fields for the properties to expose.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
        End With

    End Sub

#End Region

End Class
