''' <summary>
''' The TBLDETALLESCOTIZACIONES table.
''' </summary>
Public Class TBLDETALLESCOTIZACIONES
    Inherits _cotiza2_2000

End Class
