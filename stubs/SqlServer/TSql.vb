''' <summary>
''' Part of the stand-in for Microsoft SQL Server: turns the T-SQL that this project sends into
''' MariaDB statements. Only the idioms the project uses are rewritten.
''' </summary>
Module TSql
    ' String literals and comments are set aside first, so that nothing inside them is rewritten.
    Private ReadOnly Hidden As New Regex("(?:(?<!\w)N)?'(?:[^']|'')*'|--[^\n]*|/\*[\s\S]*?\*/", RegexOptions.IgnoreCase)
    Private ReadOnly Marker As New Regex(ChrW(1) & "(\d+)" & ChrW(2))
    Private Const I As RegexOptions = RegexOptions.IgnoreCase

    ''' <summary>The batch as a list of MariaDB statements, in order.</summary>
    Public Function Statements(ByVal Batch As String) As List(Of String)
        Dim Literals As New List(Of String)
        Dim Sql As String = Hidden.Replace(Batch, Function(m)
                                                      If m.Value.StartsWith("-") OrElse m.Value.StartsWith("/") Then Return " "
                                                      Literals.Add(If(m.Value.StartsWith("'"), m.Value, m.Value.Substring(1)))
                                                      Return ChrW(1) & (Literals.Count - 1) & ChrW(2)
                                                  End Function)
        ' Procesos.CrearBD: IF EXISTS (SELECT * FROM master..sysdatabases WHERE Name = ...) DROP DATABASE x
        Sql = Regex.Replace(Sql, "IF\s+EXISTS\s*\(\s*SELECT\s+\*\s+FROM\s+master\s*\.\s*(dbo)?\s*\.\s*sysdatabases\s+WHERE\s+name\s*=[^)]*\)\s*DROP\s+DATABASE\b", "DROP DATABASE IF EXISTS", I)
        Sql = Regex.Replace(Sql, "\[((?:[^\]]|\]\])*)\]", Function(m) "`" & m.Groups(1).Value.Replace("]]", "]").Replace("`", "``") & "`")
        Sql = Regex.Replace(Sql, "(?<![\w.`])(dbo|`dbo`)\s*\.", "", I)
        Sql = Regex.Replace(Sql, "(\w|`)\s*\.\.", "$1.")
        Sql = Regex.Replace(Sql, "SCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "CAST(LAST_INSERT_ID() AS DECIMAL(38,0))", I)
        Sql = Regex.Replace(Sql, "\bGETDATE\s*\(\s*\)", "NOW(3)", I)
        Sql = Regex.Replace(Sql, "\bISNULL\s*\(", "IFNULL(", I)
        ' T-SQL needs no semicolon between statements: a line that starts another statement ends the one before.
        Sql = Regex.Replace(Sql, "^(?=\s*((CREATE|ALTER|DROP)\s+(TABLE|DATABASE|INDEX|VIEW)|INSERT\s+INTO|UPDATE|DELETE|BEGIN\s+TRAN|COMMIT|ROLLBACK)\b)", ";", I Or RegexOptions.Multiline)

        Dim Result As New List(Of String)
        For Each Part As String In Sql.Split(";"c)
            Dim S As String = Part.Trim()
            If S = "" Then Continue For
            If Regex.IsMatch(S, "^(CREATE|ALTER)\s+TABLE\b", I) Then S = TableTypes(S)
            ' SELECT [DISTINCT] TOP n | TOP (n) ...  ->  SELECT [DISTINCT] ... LIMIT n
            Dim Top As Match = Regex.Match(S, "^SELECT\s+(DISTINCT\s+)?TOP\s*(\(\s*)?(\d+|@\w+)\s*\)?\s", I)
            If Top.Success Then S = "SELECT " & Top.Groups(1).Value & S.Substring(Top.Length) & " LIMIT " & Top.Groups(3).Value
            Result.Add(Marker.Replace(S, Function(m) Literals(CInt(m.Groups(1).Value))))
        Next
        Return Result
    End Function

    ''' <summary>Column types and options of CREATE/ALTER TABLE that MariaDB spells otherwise.</summary>
    Private Function TableTypes(ByVal S As String) As String
        S = Regex.Replace(S, "\bIDENTITY\b(\s*\(\s*\d+\s*,\s*\d+\s*\))?", "AUTO_INCREMENT", I)
        S = Regex.Replace(S, "\bN?VARCHAR\s*\(\s*MAX\s*\)|\bN?TEXT\b", "LONGTEXT", I)
        S = Regex.Replace(S, "\bVARBINARY\s*\(\s*MAX\s*\)|\bIMAGE\b", "LONGBLOB", I)
        S = Regex.Replace(S, "\b(SMALL)?DATETIME\b(?!\s*\()", "DATETIME(3)", I)
        S = Regex.Replace(S, "\bFLOAT\b(?!\s*\()", "DOUBLE", I)
        S = Regex.Replace(S, "\bN(VARCHAR|CHAR)\b", "$1", I) ' utf8mb4, where MariaDB's NVARCHAR is utf8mb3
        S = Regex.Replace(S, "\bTINYINT\b(?!\s*\()", "TINYINT UNSIGNED", I)
        S = Regex.Replace(S, "\bBIT\b", "TINYINT(1)", I)
        S = Regex.Replace(S, "\bMONEY\b", "DECIMAL(19,4)", I)
        S = Regex.Replace(S, "\bUNIQUEIDENTIFIER\b", "CHAR(36)", I)
        Return Regex.Replace(S, "\b(NON)?CLUSTERED\b", "", I)
    End Function

    ''' <summary>The DONE token's command code: SELECT 0xC1, INSERT 0xC3, DELETE 0xC4, UPDATE 0xC5, else 0.</summary>
    Public Function CommandCode(ByVal Statement As String) As UShort
        Select Case Regex.Match(Statement, "^\w+").Value.ToUpperInvariant()
            Case "SELECT" : Return &HC1US
            Case "INSERT", "REPLACE" : Return &HC3US
            Case "DELETE" : Return &HC4US
            Case "UPDATE" : Return &HC5US
            Case Else : Return 0US
        End Select
    End Function
End Module
