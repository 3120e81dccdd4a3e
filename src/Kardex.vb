''' <summary>
''' The codes that stock-history entries (HistorialMovimientos) store as Modulo and Proceso: the
''' module is the document type (1 invoices, 3 delivery notes, 8 special inputs, 9 special
''' outputs and sales returns, 10 warehouse transfers, 13 purchases, 25 goods receipts); process 3
''' is a transfer and 4 a void or deletion.
''' </summary>
Public Enum Modulos
    Facturas = 1
End Enum

Public Enum ModulosKardex
    Inventario = 10
End Enum

Public Enum ProcesosKardex
    TrasladosBodegas = 3
End Enum

Partial Public Class Procesos
    ''' <summary>The Proceso code of a deleted or voided line.</summary>
    Public Const Eliminado As Integer = 4
End Class
