''' <summary>
''' Declares no members, so it holds no data and performs no operations.
''' </summary>
Public Class Ingresos

End Class
