' Stand-in for the MyGeneration dOOdads ORM: the base of every table entity.

''' <summary>
''' Keeps a table's rows in a DataTable with a current row. Loads build parameterised T-SQL from
''' the entity's Where and Query; Save writes the added, changed and deleted rows, leaving the
''' identity column out of inserts and updates and reading it back for added rows.
''' </summary>
Public MustInherit Class SqlClientEntity

    Friend ReadOnly TableName As String
    Private ReadOnly KeyColumns() As String
    Private ReadOnly IdentityColumn As String
    Private Table As New DataTable()
    Private Position As Integer

    Public Property ConnectionString As String

    Public ReadOnly Property Query As DynamicQuery

    ''' <summary>Set by the entity's Where, so that Query.Load can read its conditions.</summary>
    Friend WhereParameters As WhereClause

    ''' <summary>
    ''' TableName may be empty for an entity that only runs raw SQL. IdentityColumn, when given,
    ''' is read back after an insert.
    ''' </summary>
    Protected Sub New(Optional ByVal TableName As String = "", Optional ByVal IdentityColumn As String = Nothing, Optional ByVal KeyColumns() As String = Nothing)
        Me.TableName = TableName
        Me.IdentityColumn = IdentityColumn
        Me.KeyColumns = If(KeyColumns, New String() {})
        Query = New DynamicQuery(Me)
    End Sub

    Protected Function Track(Of T As WhereClause)(ByVal Where As T) As T
        WhereParameters = Where
        Return Where
    End Function

#Region "Rows"

    Public ReadOnly Property DefaultView As DataView
        Get
            Return Table.DefaultView
        End Get
    End Property

    ''' <summary>Rows loaded or added, not counting those marked as deleted.</summary>
    Public ReadOnly Property RowCount As Integer
        Get
            Return Table.Select("", "", DataViewRowState.CurrentRows).Length
        End Get
    End Property

    Private ReadOnly Property Row As DataRow
        Get
            If Position < Table.Rows.Count Then Return Table.Rows(Position)
            Return Nothing
        End Get
    End Property

    Public Function MoveNext() As Boolean
        If Position < Table.Rows.Count Then Position += 1
        Return Position < Table.Rows.Count
    End Function

    Public Sub Rewind()
        Position = 0
    End Sub

    ''' <summary>A column's value in the current row; Nothing for NULL or when there is no row.</summary>
    Protected Function GetColumn(ByVal Column As String) As Object
        If Row Is Nothing OrElse Row.RowState = DataRowState.Deleted OrElse Not Table.Columns.Contains(Column) OrElse Row.IsNull(Column) Then Return Nothing
        Return Row(Column)
    End Function

    ''' <summary>A column that no load brought, as on a row added to an empty entity, is added here.</summary>
    Protected Sub SetColumn(ByVal Column As String, ByVal Value As Object)
        If Not Table.Columns.Contains(Column) Then Table.Columns.Add(Column, If(Value, "").GetType())
        Row(Column) = If(Value, DBNull.Value)
    End Sub

    Public Sub AddNew()
        Table.Rows.Add(Table.NewRow())
        Position = Table.Rows.Count - 1
    End Sub

    Public Sub MarkAsDeleted()
        If Row IsNot Nothing Then Row.Delete()
    End Sub

    Public Sub DeleteAll()
        For Each Item As DataRow In Table.Select()
            Item.Delete()
        Next
    End Sub

#End Region

#Region "Loading"

    Public Function LoadAll() As Boolean
        Return Load(New SqlCommand("SELECT * FROM [" & TableName & "]"))
    End Function

    ''' <summary>Loads the rows whose key columns equal the values, in the order of the keys.</summary>
    Protected Function LoadByKeys(ByVal ParamArray Values() As Object) As Boolean
        Dim Command As New SqlCommand()
        Command.CommandText = "SELECT * FROM [" & TableName & "] WHERE " & KeyCondition(Command, Values)
        Return Load(Command)
    End Function

    ''' <summary>
    ''' Loads what the SQL returns and gives back the first value of its first row, or Nothing. The
    ''' placeholders {0}, {1}... in the SQL stand for the values that follow, sent as parameters.
    ''' </summary>
    Protected Function LoadFromRawSql(ByVal RawSql As String, ByVal ParamArray Values() As Object) As Object
        Dim Command As New SqlCommand()
        Dim Names() As Object = Array.ConvertAll(Values, Function(Value) CObj(AddParameter(Command, If(Value, DBNull.Value))))
        Command.CommandText = If(Values.Length = 0, RawSql, String.Format(RawSql, Names))
        Load(Command)
        If Table.Rows.Count = 0 OrElse Table.Columns.Count = 0 Then Return Nothing
        Return GetColumn(Table.Columns(0).ColumnName)
    End Function

    Friend Function Load(ByVal Command As SqlCommand) As Boolean
        Dim Loaded As New DataTable(TableName)
        Execute(Command, Sub() Call New SqlDataAdapter(Command).Fill(Loaded))
        Table = Loaded
        Position = 0
        Return Table.Rows.Count > 0
    End Function

#End Region

#Region "Saving"

    Public Sub Save()
        For Each Item As DataRow In Table.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted)
            Dim Command As New SqlCommand()
            Select Case Item.RowState
                Case DataRowState.Added
                    Dim Names As New List(Of String), Values As New List(Of String)
                    For Each Column As DataColumn In Table.Columns
                        If Not Item.IsNull(Column) AndAlso Column.ColumnName <> IdentityColumn Then
                            Names.Add("[" & Column.ColumnName & "]")
                            Values.Add(AddParameter(Command, Item(Column)))
                        End If
                    Next
                    Command.CommandText = "INSERT INTO [" & TableName & "] (" & String.Join(", ", Names) & ") VALUES (" & String.Join(", ", Values) & ")"
                    If IdentityColumn Is Nothing Then
                        Execute(Command, Sub() Command.ExecuteNonQuery())
                    Else
                        Command.CommandText &= "; SELECT SCOPE_IDENTITY()"
                        Dim Id As Object = Nothing
                        Execute(Command, Sub() Id = Command.ExecuteScalar())
                        If Not Table.Columns.Contains(IdentityColumn) Then Table.Columns.Add(IdentityColumn, GetType(Integer))
                        Table.Columns(IdentityColumn).ReadOnly = False
                        Item(IdentityColumn) = Id
                    End If
                Case DataRowState.Modified
                    Dim Changes As New List(Of String)
                    For Each Column As DataColumn In Table.Columns
                        If Column.ColumnName <> IdentityColumn AndAlso Not Item(Column, DataRowVersion.Original).Equals(Item(Column, DataRowVersion.Current)) Then
                            Changes.Add("[" & Column.ColumnName & "] = " & AddParameter(Command, Item(Column)))
                        End If
                    Next
                    If Changes.Count = 0 Then Continue For
                    Command.CommandText = "UPDATE [" & TableName & "] SET " & String.Join(", ", Changes) & " WHERE " & KeyCondition(Command, Item)
                    Execute(Command, Sub() Command.ExecuteNonQuery())
                Case DataRowState.Deleted
                    Command.CommandText = "DELETE FROM [" & TableName & "] WHERE " & KeyCondition(Command, Item)
                    Execute(Command, Sub() Command.ExecuteNonQuery())
            End Select
        Next
        Table.AcceptChanges()
    End Sub

    Private Shared Function AddParameter(ByVal Command As SqlCommand, ByVal Value As Object) As String
        Dim Name As String = "@P" & Command.Parameters.Count
        Command.Parameters.AddWithValue(Name, Value)
        Return Name
    End Function

    ''' <summary>The key columns' condition, from the given values or from a row's original values.</summary>
    Private Function KeyCondition(ByVal Command As SqlCommand, ByVal Values() As Object) As String
        Dim Conditions As New List(Of String)
        For i As Integer = 0 To KeyColumns.Length - 1
            Conditions.Add("[" & KeyColumns(i) & "] = " & AddParameter(Command, If(Values(i), DBNull.Value)))
        Next
        Return String.Join(" AND ", Conditions)
    End Function

    Private Function KeyCondition(ByVal Command As SqlCommand, ByVal Item As DataRow) As String
        Return KeyCondition(Command, Array.ConvertAll(KeyColumns, Function(Key) Item(Key, DataRowVersion.Original)))
    End Function

    ''' <summary>Runs the command on this thread's transaction, or on a connection of its own.</summary>
    Private Sub Execute(ByVal Command As SqlCommand, ByVal Work As Action)
        Dim Transaction As SqlTransaction = TransactionMgr.Enlist(ConnectionString)
        If Transaction IsNot Nothing Then
            Command.Connection = Transaction.Connection
            Command.Transaction = Transaction
            Work()
        Else
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                Command.Connection = Connection
                Work()
            End Using
        End If
    End Sub

#End Region

End Class
