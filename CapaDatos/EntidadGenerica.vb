''' <summary>
''' The base of the entities on which callers also run SQL of their own: it gives them its rows and
''' a table's column names.
''' </summary>
Public MustInherit Class EntidadGenerica
    Inherits SqlClientEntity

    Protected Sub New(ByVal TableName As String, ByVal IdentityColumn As String, ByVal KeyColumns() As String)
        MyBase.New(TableName, IdentityColumn, KeyColumns)
    End Sub

    ''' <summary>The rows that the caller's SQL returns, in a DataTable named NombreTabla.</summary>
    Public Function CargarDataTableGenerico(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        LoadFromRawSql(Sql)
        Return DefaultView.ToTable(NombreTabla)
    End Function

    ''' <summary>The column names of the table NombreTabla, in order, one a row in COLUMN_NAME.</summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        LoadFromRawSql("SELECT * FROM [" & NombreTabla.Replace("]", "]]") & "] WHERE 1 = 0")
        Dim Columnas As New DataTable(NombreTabla)
        Columnas.Columns.Add("COLUMN_NAME", GetType(String))
        For Each Columna As DataColumn In DefaultView.Table.Columns
            Columnas.Rows.Add(Columna.ColumnName)
        Next
        Return Columnas
    End Function

End Class
