' Stand-in for the MyGeneration dOOdads ORM: the per-thread transaction manager.

''' <summary>
''' One manager a thread. Between BeginTransaction and the matching CommitTransaction every
''' entity's command on this thread runs on one open connection a connection string, inside its
''' transaction. Begin calls nest; only the outermost Commit commits.
''' </summary>
Public Class TransactionMgr

    <ThreadStatic> Private Shared Current As TransactionMgr

    ''' <summary>The isolation level of the transactions begun from now on.</summary>
    Public Shared Property IsolationLevel As IsolationLevel = IsolationLevel.ReadCommitted

    Private Depth As Integer
    Private ReadOnly Transactions As New Dictionary(Of String, SqlTransaction)

    Public Shared Function ThreadTransactionMgr() As TransactionMgr
        If Current Is Nothing Then Current = New TransactionMgr()
        Return Current
    End Function

    Public Shared Sub ThreadTransactionMgrReset()
        If Current IsNot Nothing Then Current.Close(False)
        Current = Nothing
    End Sub

    Public Sub BeginTransaction()
        Depth += 1
    End Sub

    Public Sub CommitTransaction()
        Depth -= 1
        If Depth <= 0 Then Close(True)
    End Sub

    Public Sub RollbackTransaction()
        Close(False)
    End Sub

    ''' <summary>The open transaction for this connection string, or Nothing outside a transaction.</summary>
    Friend Shared Function Enlist(ByVal ConnectionString As String) As SqlTransaction
        Dim Manager As TransactionMgr = Current
        If Manager Is Nothing OrElse Manager.Depth <= 0 Then Return Nothing
        Dim Transaction As SqlTransaction = Nothing
        If Not Manager.Transactions.TryGetValue(ConnectionString, Transaction) Then
            Dim Connection As New SqlConnection(ConnectionString)
            Connection.Open()
            Transaction = Connection.BeginTransaction(IsolationLevel)
            Manager.Transactions.Add(ConnectionString, Transaction)
        End If
        Return Transaction
    End Function

    Private Sub Close(ByVal Commit As Boolean)
        For Each Transaction As SqlTransaction In Transactions.Values
            Dim Connection As SqlConnection = Transaction.Connection
            If Commit Then Transaction.Commit() Else Transaction.Rollback()
            Connection.Close()
        Next
        Transactions.Clear()
        Depth = 0
    End Sub

End Class
