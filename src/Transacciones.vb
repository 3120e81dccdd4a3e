' Wraps the dOOdads per-thread transaction manager so that saves made between Iniciar and
' Confirmar share one transaction. Confirmar and Cancelar use the manager stored by a start
' method, so a start method must run first.
Imports MyGeneration.dOOdads
Imports System.Data

Public Class Transacciones

    Dim tx As TransactionMgr

    Sub Iniciar()
        tx = TransactionMgr.ThreadTransactionMgr()
        tx.BeginTransaction()
    End Sub

    Sub IniciarNoConfirmado()
        ' This is set on the shared manager type, so the isolation level also applies to later
        ' transactions.
        TransactionMgr.IsolationLevel = IsolationLevel.ReadUncommitted
        tx = TransactionMgr.ThreadTransactionMgr()
        tx.BeginTransaction()

    End Sub

    Sub Confirmar()

        tx.CommitTransaction()

    End Sub

    Sub Cancelar()

        tx.RollbackTransaction()
        TransactionMgr.ThreadTransactionMgrReset()
    End Sub

    Sub InicializarConexion(ByVal cadena As String)
        Conectar.Conexion = cadena
    End Sub

End Class
