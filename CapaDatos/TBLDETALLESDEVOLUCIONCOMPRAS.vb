''' <summary>
''' The TBLDETALLESDEVOLUCIONCOMPRAS table.
''' </summary>
Public Class TBLDETALLESDEVOLUCIONCOMPRAS
    Inherits _dev_comp2_2000

End Class
