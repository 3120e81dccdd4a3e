' The stand-in for Microsoft SQL Server (not the product), which can't run here: a small TDS server for
' System.Data.SqlClient that hands every statement to MariaDB. Started by stubs/start.sh.

''' <summary>
''' It speaks enough TDS for System.Data.SqlClient
''' (PRELOGIN without encryption, LOGIN7, SQL batches, RPC sp_executesql, transaction requests, attention)
''' on 127.0.0.1:1433, answers SQL Browser requests on UDP 1434 for its named instance, and hands every
''' statement, rewritten by TSql, to MariaDB through MySqlConnector, one MariaDB connection per client.
''' </summary>
Module Program
    Public Setting As Func(Of String, String) = Function(Key) ConfigurationManager.AppSettings(Key)
    Public TcpPort As Integer

    Sub Main(ByVal Args As String())
        TcpPort = CInt(If(Args.Length > 0, Args(0), Setting("TcpPort")))
        Dim Address As IPAddress = IPAddress.Parse(Setting("Address"))
        Dim Browser As New Thread(Sub() Browse(Address)) With {.IsBackground = True}
        Browser.Start()
        Dim Listener As New TcpListener(Address, TcpPort)
        Listener.Start()
        Console.WriteLine("SQL Server stand-in listening on {0}:{1}", Address, TcpPort)
        ' Session ids here start at 51 and only ever count up, one for each accepted connection,
        ' unlike SQL Server, which gives the id of an ended session to a later one.
        Dim Spid As Integer = 50
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Spid += 1
            Dim Session As New Session(Client, Spid)
            Call New Thread(AddressOf Session.Run) With {.IsBackground = True}.Start()
        Loop
    End Sub

    ''' <summary>SQL Browser (SSRP): tells a client which TCP port serves the named instance.</summary>
    Private Sub Browse(ByVal Address As IPAddress)
        Try
            Dim Udp As New UdpClient(New IPEndPoint(Address, CInt(Setting("BrowserPort"))))
            Dim Instance As String = Setting("Instance")
            Dim Info As String = "ServerName;" & Dns.GetHostName() & ";InstanceName;" & Instance & ";IsClustered;No;Version;15.0.2000.5;tcp;" & TcpPort & ";;"
            Do
                Dim From As IPEndPoint = Nothing
                Dim Request As Byte() = Udp.Receive(From)
                Dim Answer As Byte() = Nothing
                Select Case Request(0)
                    Case 2, 3 ' CLNT_BCAST_EX, CLNT_UCAST_EX: every instance
                        Answer = Encoding.ASCII.GetBytes(Info)
                    Case 4 ' CLNT_UCAST_INST: one instance by name
                        If String.Equals(Encoding.ASCII.GetString(Request, 1, Request.Length - 1).TrimEnd(ChrW(0)), Instance, StringComparison.OrdinalIgnoreCase) Then Answer = Encoding.ASCII.GetBytes(Info)
                    Case &HF ' CLNT_UCAST_DAC
                        ' Asked for the dedicated admin connection, this answers with the ordinary
                        ' TCP port, unlike SQL Server, whose admin connection listens on a port of
                        ' its own.
                        Udp.Send({5, 6, 0, 1, CByte(TcpPort And 255), CByte(TcpPort >> 8)}, 6, From)
                End Select
                If Answer IsNot Nothing Then
                    Dim Reply As Byte() = New Byte(Answer.Length + 2) {}
                    Reply(0) = 5 ' SVR_RESP
                    BitConverter.GetBytes(CUShort(Answer.Length)).CopyTo(Reply, 1)
                    Answer.CopyTo(Reply, 3)
                    Udp.Send(Reply, Reply.Length, From)
                End If
            Loop
        Catch Ex As Exception
            Console.Error.WriteLine("SQL Browser: " & Ex.Message)
        End Try
    End Sub
End Module

''' <summary>One client connection: reads TDS messages and answers them through its MariaDB connection.</summary>
Class Session
    Private Const Collation As String = "0904D00034" ' SQL_Latin1_General_CP1_CI_AS, code page 1252
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private ReadOnly Client As TcpClient, Wire As NetworkStream, Spid As Integer
    Private ReadOnly Buffer As New MemoryStream()
    Private ReadOnly W As New BinaryWriter(Buffer)
    Private Db As MySqlConnection, LoginDatabase As String, User As String, LoginMessage As Byte(), Windows As Kerberos
    Private InTransaction As Boolean, TransactionId As Long

    Public Sub New(ByVal Client As TcpClient, ByVal Spid As Integer)
        Me.Client = Client : Me.Spid = Spid : Wire = Client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Dim Type As Byte, Status As Byte
            Do
                Dim Message As Byte() = ReadMessage(Type, Status)
                If Message Is Nothing Then Exit Do
                ' Either reset bit (0x08, or 0x10, which keeps the transaction) leads to
                ' ResetConnection, which only rolls back an open transaction and restores the
                ' login database. SQL Server resets the whole session state, and under 0x10 leaves
                ' a running transaction open.
                If (Status And &H18) <> 0 AndAlso Db IsNot Nothing Then ResetConnection()
                Select Case Type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(Message) Then Exit Do
                    Case &H11 : If Not Authenticate(Message) Then Exit Do
                    Case 1 : Batch(Message)
                    Case 3 : Rpc(Message)
                    Case &HE : TransactionRequest(Message)
                    ' Each request is answered in full before the next message is read, so an
                    ' attention gets only an acknowledging DONE and nothing is cancelled, unlike
                    ' SQL Server, which stops the running request.
                    Case 6 : Done(&HFD, &H20, 0, 0) ' attention: the request has been answered already
                    Case Else : Fail(50000, "The SQL Server stand-in does not handle TDS packet type " & Type) : Done(&HFD, 2, 0, 0)
                End Select
                Send()
            Loop
        Catch Ex As IOException
        Catch Ex As Exception
            Console.Error.WriteLine("Session {0}: {1}", Spid, Ex)
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

#Region "Packets"
    Private Function ReadMessage(ByRef Type As Byte, ByRef Status As Byte) As Byte()
        Dim Message As New MemoryStream()
        Dim First As Boolean = True
        Do
            Dim Header As Byte() = ReadExactly(8)
            If Header Is Nothing Then Return Nothing
            Type = Header(0)
            If First Then Status = Header(1) : First = False
            Dim Body As Byte() = ReadExactly(Header(2) * 256 + Header(3) - 8)
            If Body Is Nothing Then Return Nothing
            Message.Write(Body, 0, Body.Length)
            If (Header(1) And 1) <> 0 Then Return Message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal Count As Integer) As Byte()
        Dim Data As Byte() = New Byte(Count - 1) {}
        Dim Got As Integer = 0
        While Got < Count
            Dim N As Integer = Wire.Read(Data, Got, Count - Got)
            If N = 0 Then Return Nothing
            Got += N
        End While
        Return Data
    End Function

    ''' <summary>Sends the tokens written so far as one tabular-result message, in packets of at most 4096 bytes.</summary>
    Private Sub Send()
        Dim Data As Byte() = Buffer.ToArray()
        Buffer.SetLength(0)
        Dim Offset As Integer = 0, Id As Integer = 1
        Do
            Dim N As Integer = Math.Min(4096 - 8, Data.Length - Offset)
            Dim Last As Boolean = Offset + N >= Data.Length
            Wire.Write({4, If(Last, 1, 0), CByte((N + 8) >> 8), CByte((N + 8) And 255), CByte(Spid >> 8), CByte(Spid And 255), CByte(Id And 255), 0}, 0, 8)
            Wire.Write(Data, Offset, N)
            Offset += N : Id += 1
        Loop Until Offset >= Data.Length
    End Sub
#End Region

#Region "Tokens"
    Private Sub BVarChar(ByVal B As BinaryWriter, ByVal S As String)
        B.Write(CByte(S.Length)) : B.Write(Encoding.Unicode.GetBytes(S))
    End Sub

    ''' <summary>A token whose body follows a two-byte length.</summary>
    Private Sub Token(ByVal Type As Byte, ByVal Body As Action(Of BinaryWriter))
        Dim M As New MemoryStream()
        Body(New BinaryWriter(M))
        W.Write(Type) : W.Write(CUShort(M.Length)) : W.Write(M.ToArray())
    End Sub

    Private Sub EnvChange(ByVal Type As Byte, ByVal NewValue As String, ByVal OldValue As String)
        Token(&HE3, Sub(B)
                        B.Write(Type) : BVarChar(B, NewValue) : BVarChar(B, OldValue)
                    End Sub)
    End Sub

    Private Sub EnvChange(ByVal Type As Byte, ByVal NewValue As Byte(), ByVal OldValue As Byte())
        Token(&HE3, Sub(B)
                        B.Write(Type) : B.Write(CByte(NewValue.Length)) : B.Write(NewValue) : B.Write(CByte(OldValue.Length)) : B.Write(OldValue)
                    End Sub)
    End Sub

    ''' <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF); status 1 more, 2 error, 0x10 count, 0x20 attention.</summary>
    Private Sub Done(ByVal Type As Byte, ByVal Status As UShort, ByVal Command As UShort, ByVal Count As Long)
        W.Write(Type) : W.Write(Status) : W.Write(Command) : W.Write(Count)
    End Sub

    Private Sub Fail(ByVal Number As Integer, ByVal Text As String, Optional ByVal Severity As Byte = 16)
        Console.Error.WriteLine("Session {0}: error {1}: {2}", Spid, Number, Text)
        Token(&HAA, Sub(B)
                        B.Write(Number) : B.Write(CByte(1)) : B.Write(Severity)
                        B.Write(CUShort(Text.Length)) : B.Write(Encoding.Unicode.GetBytes(Text))
                        BVarChar(B, Dns.GetHostName()) : BVarChar(B, "") : B.Write(1)
                    End Sub)
    End Sub

    ''' <summary>MariaDB's error numbers as SQL Server's, for those that callers tell apart.</summary>
    Private Shared Function ErrorNumber(ByVal MariaDbNumber As Integer) As Integer
        Select Case MariaDbNumber
            Case 1062 : Return 2627 ' duplicate key
            Case 1146 : Return 208  ' invalid object name
            Case 1054 : Return 207  ' invalid column name
            Case 1064 : Return 102  ' syntax error
            Case 1048 : Return 515  ' NULL into NOT NULL column
            Case 1406 : Return 8152 ' string would be truncated
            Case 1451, 1452 : Return 547 ' foreign key conflict
            Case 1050 : Return 2714 ' object exists
            Case 1007 : Return 1801 ' database exists
            Case 1008, 1049 : Return 911 ' no such database
            Case Else : Return 50000
        End Select
    End Function
#End Region

#Region "Login"
    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (2 = not supported), INSTOPT (0 = ok), THREADID (empty), MARS (off)
        W.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF})
        W.Write(New Byte() {15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Function Login(ByVal M As Byte()) As Boolean
        Dim Field = Function(Offset As Integer) Encoding.Unicode.GetString(M, BitConverter.ToUInt16(M, Offset), 2 * BitConverter.ToUInt16(M, Offset + 2))
        User = Field(40)
        LoginDatabase = Field(68)
        ' An empty database name gives master here, where SQL Server would open the login's
        ' default database.
        If LoginDatabase = "" Then LoginDatabase = "master"
        LoginMessage = M
        ' With SQL Server authentication the password field is never read, so any user name opens
        ' a session; SQL Server checks the password first.
        If (M(25) And &H80) = 0 Then Return Open()
        ' Integrated Security: the Kerberos token rides in the SSPI field; later ones in SSPI messages.
        Windows = New Kerberos()
        Dim Length As Integer = BitConverter.ToUInt16(M, 80)
        If Length = &HFFFF Then Length = BitConverter.ToInt32(M, 90)
        Return Authenticate(M.Skip(BitConverter.ToUInt16(M, 78)).Take(Length).ToArray())
    End Function

    Private Function Authenticate(ByVal Ticket As Byte()) As Boolean
        Dim Complete As Boolean, Reply As Byte()
        Try
            Reply = Windows.Accept(Ticket, Complete)
        Catch Ex As InvalidOperationException
            Fail(18452, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication. (" & Ex.Message & ")", 14)
            Done(&HFD, 2, 0, 0)
            Send()
            Return False
        End Try
        ' Once the client is authenticated its ticket is enough: Mono's SqlClient feeds a last server
        ' token to a new context, so none is sent then.
        If Reply IsNot Nothing AndAlso Not Complete Then Token(&HED, Sub(B)
                                                 B.Write(CUShort(Reply.Length))
                                                 B.Write(Reply)
                                             End Sub)
        If Not Complete Then Return True
        User = Windows.User
        Windows.Dispose()
        Return Open()
    End Function

    Private Function Open() As Boolean
        Dim M As Byte() = LoginMessage
        Try
            Db = New MySqlConnection(New MySqlConnectionStringBuilder() With {
                .Server = Setting("MariaDbServer"), .Port = CUInt(Setting("MariaDbPort")),
                .UserID = Setting("MariaDbUser"), .Password = Setting("MariaDbPassword"),
                .AllowUserVariables = True, .NoBackslashEscapes = True, .Pooling = False, .DefaultCommandTimeout = 0}.ConnectionString)
            Db.Open()
            ' T-SQL behaviour: "quoted" identifiers, no backslash escapes, CHAR(n) values padded to n.
            Execute("SET SESSION sql_mode = 'ANSI_QUOTES,NO_BACKSLASH_ESCAPES,PAD_CHAR_TO_FULL_LENGTH,STRICT_TRANS_TABLES,NO_ENGINE_SUBSTITUTION'")
            If LoginDatabase.ToLowerInvariant() = "master" Then Execute("CREATE DATABASE IF NOT EXISTS master")
            Db.ChangeDatabase(LoginDatabase)
        Catch Ex As MySqlException
            Fail(4060, String.Format("Cannot open database ""{0}"" requested by the login. The login failed. ({1})", LoginDatabase, Ex.Message), 11)
            Fail(18456, String.Format("Login failed for user '{0}'.", User), 14)
            Done(&HFD, 2, 0, 0)
            Send()
            Return False
        End Try
        EnvChange(1, LoginDatabase, "master")
        EnvChange(7, SqlHex(Collation), New Byte() {})
        Token(&HAD, Sub(B)
                        B.Write(CByte(1))
                        B.Write(New Byte() {M(7), M(6), M(5), M(4)}) ' the client's TDS version, high byte first
                        BVarChar(B, "SQL Server stand-in")
                        B.Write(New Byte() {15, 0, 7, &HD0})
                    End Sub)
        EnvChange(4, BitConverter.ToInt32(M, 8).ToString(), "4096")
        Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Private Shared Function SqlHex(ByVal Hex As String) As Byte()
        Return Enumerable.Range(0, Hex.Length \ 2).Select(Function(i) Convert.ToByte(Hex.Substring(2 * i, 2), 16)).ToArray()
    End Function

    ''' <summary>A pooled connection taken again: its transaction is rolled back and its database is the login one.</summary>
    Private Sub ResetConnection()
        If InTransaction Then Execute("ROLLBACK") : Execute("SET autocommit = 1") : InTransaction = False
        If Db.Database <> LoginDatabase Then Db.ChangeDatabase(LoginDatabase)
    End Sub
#End Region

#Region "Requests"
    Private Shared Function AfterHeaders(ByVal M As Byte()) As Integer
        Return BitConverter.ToInt32(M, 0) ' ALL_HEADERS: its total length comes first
    End Function

    Private Sub Batch(ByVal M As Byte())
        Dim Start As Integer = AfterHeaders(M)
        Dim Ok As Boolean = Run(Encoding.Unicode.GetString(M, Start, M.Length - Start), New List(Of KeyValuePair(Of String, Object)), &HFD)
        Done(&HFD, If(Ok, 0US, 2US), 0, 0)
    End Sub

    Private Sub Rpc(ByVal M As Byte())
        Dim P As Integer = AfterHeaders(M)
        Do While P < M.Length
            Dim NameLength As Integer = BitConverter.ToUInt16(M, P), Name As String
            If NameLength = &HFFFF Then
                Name = If(BitConverter.ToUInt16(M, P + 2) = 10, "sp_executesql", "procedure " & BitConverter.ToUInt16(M, P + 2)) : P += 4
            Else
                Name = Encoding.Unicode.GetString(M, P + 2, 2 * NameLength) : P += 2 + 2 * NameLength
            End If
            P += 2 ' option flags
            Dim Parameters As New List(Of KeyValuePair(Of String, Object))
            Do While P < M.Length AndAlso M(P) <> &HFF AndAlso M(P) <> &H80
                Dim ParameterName As String = Nothing
                Dim Value As Object = ReadParameter(M, P, ParameterName)
                Parameters.Add(New KeyValuePair(Of String, Object)(ParameterName, Value))
            Loop
            P += 1 ' the separator of batched RPCs
            Dim Ok As Boolean
            If Name.ToLowerInvariant().EndsWith("sp_executesql") Then
                ' Parameters(0) holds the statement and Parameters(1) its declaration list, which
                ' is skipped. No RETURNVALUE token is ever written, so output parameters never
                ' reach the client, unlike SQL Server.
                Ok = Run(CStr(Parameters(0).Value), Parameters.Skip(2).ToList(), &HFF)
            Else
                ' Every procedure other than sp_executesql fails with 2812, unlike SQL Server,
                ' which runs stored procedures.
                Fail(2812, String.Format("Could not find stored procedure '{0}'.", Name))
            End If
            W.Write(CByte(&H79)) : W.Write(If(Ok, 0, 1)) ' RETURNSTATUS
            Done(&HFE, If(Ok, 0US, 2US), 0, 0)
        Loop
    End Sub

    ''' <summary>TM requests: begin (5), commit (7), rollback (8) and save (9) of a transaction.</summary>
    Private Sub TransactionRequest(ByVal M As Byte())
        Dim P As Integer = AfterHeaders(M)
        Dim Request As Integer = BitConverter.ToUInt16(M, P)
        Try
            Select Case Request
                Case 5 : BeginTransaction(M(P + 2))
                Case 7 : EndTransaction("COMMIT", 9)
                Case 8
                    Dim Savepoint As String = Encoding.Unicode.GetString(M, P + 3, 2 * M(P + 2))
                    If Savepoint = "" Then EndTransaction("ROLLBACK", 10) Else Execute("ROLLBACK TO SAVEPOINT `" & Savepoint & "`")
                Case 9 : Execute("SAVEPOINT `" & Encoding.Unicode.GetString(M, P + 3, 2 * M(P + 2)) & "`")
                Case Else : Throw New NotSupportedException("The SQL Server stand-in does not handle transaction request " & Request)
            End Select
            Done(&HFD, 0, 0, 0)
        Catch Ex As Exception
            Fail(If(TypeOf Ex Is MySqlException, ErrorNumber(CType(Ex, MySqlException).Number), 50000), Ex.Message)
            Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Private Sub BeginTransaction(ByVal Isolation As Integer)
        Dim Levels As String() = {"", "READ UNCOMMITTED", "READ COMMITTED", "REPEATABLE READ", "SERIALIZABLE", "REPEATABLE READ"}
        ' TDS isolation level 5 is snapshot, which runs as REPEATABLE READ here rather than with
        ' SQL Server's row versioning.
        If Isolation > 0 AndAlso Isolation < Levels.Length Then Execute("SET TRANSACTION ISOLATION LEVEL " & Levels(Isolation))
        Execute("SET autocommit = 0")
        InTransaction = True : TransactionId += 1
        EnvChange(8, BitConverter.GetBytes(TransactionId), New Byte() {})
    End Sub

    Private Sub EndTransaction(ByVal Sql As String, ByVal Change As Byte)
        Execute(Sql) : Execute("SET autocommit = 1")
        InTransaction = False
        EnvChange(Change, New Byte() {}, BitConverter.GetBytes(TransactionId))
    End Sub

    Private Sub Execute(ByVal Sql As String)
        Using Command As New MySqlCommand(Sql, Db)
            Command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Runs a batch statement by statement, writing each one's results and DONE (or DONEINPROC) token.
    ''' False, with an ERROR token written, when a statement failed; the rest of the batch is not run.
    ''' </summary>
    Private Function Run(ByVal Sql As String, ByVal Parameters As List(Of KeyValuePair(Of String, Object)), ByVal DoneType As Byte) As Boolean
        Try
            For Each Statement As String In TSql.Statements(Sql)
                Dim Word As Match = Regex.Match(Statement, "^(BEGIN\s+TRAN(SACTION)?|COMMIT|ROLLBACK|USE|SET\s+(NOCOUNT|FMTONLY|NO_BROWSETABLE|XACT_ABORT|ANSI_\w+))\b", RegexOptions.IgnoreCase)
                Select Case Word.Value.ToUpperInvariant().Split(" "c)(0)
                    Case "BEGIN" : BeginTransaction(0)
                    Case "COMMIT" : EndTransaction("COMMIT", 9)
                    Case "ROLLBACK" : EndTransaction("ROLLBACK", 10)
                    Case "USE"
                        Dim Old As String = Db.Database
                        Db.ChangeDatabase(Statement.Substring(3).Trim().Trim("`"c))
                        EnvChange(1, Db.Database, Old)
                    ' SET NOCOUNT ON and the other options matched above are accepted but change
                    ' nothing, so DONE tokens still carry row counts, unlike SQL Server, which
                    ' drops the count under NOCOUNT.
                    Case "SET" ' SqlClient's and T-SQL's session options: nothing to do here
                    Case Else
                        Using Command As New MySqlCommand(Statement, Db)
                            For Each Parameter In Parameters
                                Command.Parameters.AddWithValue(Parameter.Key, Parameter.Value)
                            Next
                            Using Reader As MySqlDataReader = Command.ExecuteReader()
                                Dim Results As Boolean = False
                                Do
                                    If Reader.FieldCount > 0 Then Results = True : Done(DoneType, &H11, &HC1, WriteResult(Reader))
                                Loop While Reader.NextResult()
                                Dim Code As UShort = TSql.CommandCode(Statement)
                                If Not Results Then Done(DoneType, If(Code = 0, 1US, &H11US), Code, Math.Max(0, Reader.RecordsAffected))
                            End Using
                        End Using
                        Continue For
                End Select
                Done(DoneType, 1, 0, 0)
            Next
            Return True
        Catch Ex As MySqlException
            ' Every failing statement ends the batch here, even one whose error SQL Server would
            ' report and then go on to the next statement.
            Fail(ErrorNumber(Ex.Number), Ex.Message)
        Catch Ex As Exception
            Fail(50000, Ex.Message)
        End Try
        Return False
    End Function
#End Region

#Region "Parameters"
    ''' <summary>Reads one RPC parameter (name, status, TYPE_INFO, value) at P and moves P past it.</summary>
    Private Function ReadParameter(ByVal M As Byte(), ByRef P As Integer, ByRef Name As String) As Object
        Name = Encoding.Unicode.GetString(M, P + 1, 2 * M(P)) : P += 1 + 2 * M(P)
        P += 1 ' status: by reference, default value
        Dim Type As Byte = M(P) : P += 1
        Dim N As Integer
        Select Case Type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN BITN FLTN MONEYN DATETIMN GUID
                N = M(P + 1) : P += 2
                If N = 0 Then Return DBNull.Value
                P += N
                Return FixedValue(Type, M, P - N, N)
            Case &H6A, &H6C ' DECIMALN NUMERICN
                Dim Precision As Byte = M(P + 1), Scale As Byte = M(P + 2)
                N = M(P + 3) : P += 4
                If N = 0 Then Return DBNull.Value
                Dim Data(3) As Integer
                For i = 0 To (N - 1) \ 4 - 1
                    Data(i) = BitConverter.ToInt32(M, P + 1 + 4 * i)
                Next
                P += N
                Return New SqlDecimal(Precision, Scale, M(P - N) = 1, Data(0), Data(1), Data(2), Data(3)).Value
            Case &H28, &H29, &H2A, &H2B ' DATEN TIMEN DATETIME2N DATETIMEOFFSETN
                Dim Scale As Integer = If(Type = &H28, 0, M(P))
                If Type <> &H28 Then P += 1
                N = M(P) : P += 1
                If N = 0 Then Return DBNull.Value
                P += N
                Dim TimeLength As Integer = If(Type = &H28, 0, If(Type = &H2B, N - 5, If(Type = &H2A, N - 3, N)))
                Dim Time As Long = Unsigned(M, P - N, TimeLength) * CLng(10 ^ (7 - Scale))
                If Type = &H29 Then Return New TimeSpan(Time)
                Dim Value As DateTime = New DateTime(1, 1, 1).AddDays(Unsigned(M, P - N + TimeLength, 3)).AddTicks(Time)
                If Type = &H2B Then Value = Value.AddMinutes(BitConverter.ToInt16(M, P - 2))
                Return Value
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' BIGVARCHAR BIGCHAR NVARCHAR NCHAR BIGVARBINARY BIGBINARY
                Dim MaxLength As Integer = BitConverter.ToUInt16(M, P) : P += 2
                Dim Text As Encoding = If(Type = &HE7 OrElse Type = &HEF, Encoding.Unicode, If(Type = &HA7 OrElse Type = &HAF, Ansi, Nothing))
                If Text IsNot Nothing Then P += 5 ' collation
                Dim Data As Byte() = Nothing
                If MaxLength = &HFFFF Then ' PLP: total length, then chunks ended by an empty one
                    If BitConverter.ToUInt64(M, P) = ULong.MaxValue Then
                        P += 8
                    Else
                        Dim Chunks As New MemoryStream()
                        P += 8
                        Do
                            N = BitConverter.ToInt32(M, P) : P += 4
                            Chunks.Write(M, P, N) : P += N
                        Loop While N > 0
                        Data = Chunks.ToArray()
                    End If
                Else
                    N = BitConverter.ToUInt16(M, P) : P += 2
                    If N <> &HFFFF Then Data = M.Skip(P).Take(N).ToArray() : P += N
                End If
                If Data Is Nothing Then Return DBNull.Value
                Return If(Text Is Nothing, CObj(Data), Text.GetString(Data))
            Case &H23, &H63, &H22 ' TEXT NTEXT IMAGE
                P += If(Type = &H22, 4, 9) ' maximum length, collation
                N = BitConverter.ToInt32(M, P) : P += 4
                If N = -1 Then Return DBNull.Value
                P += N
                Dim Data As Byte() = M.Skip(P - N).Take(N).ToArray()
                Return If(Type = &H22, CObj(Data), If(Type = &H63, Encoding.Unicode, Ansi).GetString(Data))
            Case Else
                Throw New NotSupportedException("The SQL Server stand-in does not handle parameter type 0x" & Hex(Type))
        End Select
    End Function

    Private Shared Function Unsigned(ByVal M As Byte(), ByVal P As Integer, ByVal Length As Integer) As Long
        Dim Value As Long = 0
        For i = Length - 1 To 0 Step -1
            Value = Value * 256 + M(P + i)
        Next
        Return Value
    End Function

    Private Shared Function FixedValue(ByVal Type As Byte, ByVal M As Byte(), ByVal P As Integer, ByVal N As Integer) As Object
        Select Case Type
            Case &H26 : Return If(N = 1, CObj(M(P)), If(N = 2, CObj(BitConverter.ToInt16(M, P)), If(N = 4, CObj(BitConverter.ToInt32(M, P)), BitConverter.ToInt64(M, P))))
            Case &H68 : Return M(P) <> 0
            Case &H6D : Return If(N = 4, CObj(BitConverter.ToSingle(M, P)), BitConverter.ToDouble(M, P))
            Case &H6E : Return If(N = 4, BitConverter.ToInt32(M, P), (CLng(BitConverter.ToInt32(M, P)) << 32) Or BitConverter.ToUInt32(M, P + 4)) / 10000D
            Case &H6F
                If N = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(M, P)).AddMinutes(BitConverter.ToUInt16(M, P + 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(M, P)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(M, P + 4) / 0.3))
            Case Else : Return New Guid(M.Skip(P).Take(16).ToArray())
        End Select
    End Function
#End Region

#Region "Results"
    ''' <summary>Writes COLMETADATA and a ROW per row of the reader's current result; returns the row count.</summary>
    Private Function WriteResult(ByVal Reader As MySqlDataReader) As Long
        Dim Schema As DataTable = Reader.GetSchemaTable()
        Dim Count As Integer = Reader.FieldCount
        Dim Kinds(Count - 1) As String, Scales(Count - 1) As Integer
        W.Write(CByte(&H81)) : W.Write(CUShort(Count))
        For i = 0 To Count - 1
            Dim Column As DataRow = Schema.Rows(i)
            W.Write(0UI) ' user type
            ' Every column is declared nullable, whatever MariaDB reports, unlike SQL Server,
            ' which sends each column's own nullability.
            W.Write(CUShort(&H9 Or If(Column("IsAutoIncrement") Is DBNull.Value OrElse Not CBool(Column("IsAutoIncrement")), 0, &H10))) ' nullable, identity
            Dim Size As Integer = If(Column("ColumnSize") Is DBNull.Value, 0, CInt(Column("ColumnSize")))
            Select Case Type.GetTypeCode(Reader.GetFieldType(i))
                Case TypeCode.Boolean : Kinds(i) = "bit" : W.Write(New Byte() {&H68, 1})
                Case TypeCode.Byte : Kinds(i) = "int1" : W.Write(New Byte() {&H26, 1})
                Case TypeCode.SByte, TypeCode.Int16 : Kinds(i) = "int2" : W.Write(New Byte() {&H26, 2})
                Case TypeCode.UInt16, TypeCode.Int32 : Kinds(i) = "int4" : W.Write(New Byte() {&H26, 4})
                Case TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64 : Kinds(i) = "int8" : W.Write(New Byte() {&H26, 8})
                Case TypeCode.Single : Kinds(i) = "flt4" : W.Write(New Byte() {&H6D, 4})
                Case TypeCode.Double : Kinds(i) = "flt8" : W.Write(New Byte() {&H6D, 8})
                ' Every date-time column goes out as the old datetime type, so WriteValue rounds
                ' times finer than 1/300 second, whatever type the column was declared with.
                Case TypeCode.DateTime : Kinds(i) = "datetime" : W.Write(New Byte() {&H6F, 8})
                Case TypeCode.Decimal
                    Dim Precision As Integer = If(Column("NumericPrecision") Is DBNull.Value, 38, Math.Min(38, Math.Max(1, CInt(Column("NumericPrecision")))))
                    Scales(i) = If(Column("NumericScale") Is DBNull.Value, 0, Math.Min(Precision, CInt(Column("NumericScale"))))
                    Kinds(i) = "decimal" : W.Write(New Byte() {&H6A, 17, CByte(Precision), CByte(Scales(i))})
                Case Else
                    If Reader.GetFieldType(i) Is GetType(Guid) Then
                        Kinds(i) = "guid" : W.Write(New Byte() {&H24, 16})
                    ElseIf Reader.GetFieldType(i) Is GetType(Byte()) Then
                        ' Each byte-array column is described as VARBINARY(MAX) whatever its size,
                        ' so its values travel as PLP, where SQL Server would give a sized binary
                        ' column a fixed length.
                        Kinds(i) = "binary" : W.Write(New Byte() {&HA5, &HFF, &HFF}) ' VARBINARY(MAX)
                    ElseIf Size > 0 AndAlso Size <= 4000 Then
                        ' Every string column goes out as nvarchar (or nvarchar(max) above 4000
                        ' characters or with no size), with the single collation above, even where
                        ' SQL Server would send varchar or char.
                        Kinds(i) = "nvarchar" : W.Write(CByte(&HE7)) : W.Write(CUShort(2 * Size)) : W.Write(SqlHex(Collation))
                    Else
                        Kinds(i) = "nvarcharmax" : W.Write(New Byte() {&HE7, &HFF, &HFF}) : W.Write(SqlHex(Collation))
                    End If
            End Select
            BVarChar(W, Reader.GetName(i))
        Next
        Dim Rows As Long = 0
        While Reader.Read()
            W.Write(CByte(&HD1))
            For i = 0 To Count - 1
                WriteValue(Kinds(i), Scales(i), Reader.GetValue(i))
            Next
            Rows += 1
        End While
        Return Rows
    End Function

    Private Sub WriteValue(ByVal Kind As String, ByVal Scale As Integer, ByVal Value As Object)
        If Value Is DBNull.Value Then
            Select Case Kind
                Case "nvarchar" : W.Write(UShort.MaxValue)
                Case "nvarcharmax", "binary" : W.Write(ULong.MaxValue)
                Case Else : W.Write(CByte(0))
            End Select
            Return
        End If
        Select Case Kind
            Case "bit" : W.Write(CByte(1)) : W.Write(CByte(If(CBool(Value), 1, 0)))
            Case "int1" : W.Write(CByte(1)) : W.Write(CByte(Value))
            Case "int2" : W.Write(CByte(2)) : W.Write(CShort(Value))
            Case "int4" : W.Write(CByte(4)) : W.Write(CInt(Value))
            Case "int8" : W.Write(CByte(8)) : W.Write(CLng(Value))
            Case "flt4" : W.Write(CByte(4)) : W.Write(CSng(Value))
            Case "flt8" : W.Write(CByte(8)) : W.Write(CDbl(Value))
            Case "guid" : W.Write(CByte(16)) : W.Write(CType(Value, Guid).ToByteArray())
            Case "decimal"
                Dim D As New SqlDecimal(CDec(Value))
                D = SqlDecimal.AdjustScale(D, Scale - D.Scale, True)
                W.Write(CByte(17)) : W.Write(CByte(If(D.IsPositive, 1, 0)))
                For Each Part As Integer In D.Data
                    W.Write(Part)
                Next
            Case "datetime" ' days since 1900-01-01 and 1/300 seconds since midnight
                Dim D As DateTime = CDate(Value)
                Dim Days As Integer = CInt((D.Date - New DateTime(1900, 1, 1)).TotalDays)
                Dim Ticks As Long = CLng(Math.Round(D.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If Ticks >= 300L * 86400 Then Days += 1 : Ticks = 0
                W.Write(CByte(8)) : W.Write(Days) : W.Write(CUInt(Ticks))
            Case "nvarchar"
                Dim Data As Byte() = Encoding.Unicode.GetBytes(Value.ToString())
                W.Write(CUShort(Data.Length)) : W.Write(Data)
            Case Else ' PLP: total length, one chunk, an empty chunk
                Dim Data As Byte() = If(Kind = "binary", CType(Value, Byte()), Encoding.Unicode.GetBytes(Value.ToString()))
                W.Write(CULng(Data.Length))
                If Data.Length > 0 Then W.Write(Data.Length) : W.Write(Data)
                W.Write(0)
        End Select
    End Sub
#End Region
End Class
