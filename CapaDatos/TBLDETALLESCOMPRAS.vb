''' <summary>
''' The TBLDETALLESCOMPRAS table.
''' </summary>
Public Class TBLDETALLESCOMPRAS
    Inherits _compras2_2000

End Class
