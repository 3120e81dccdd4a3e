''' <summary>
''' The TBLFACTURASR table, whose columns are those of TBLFACTURASTMP.
''' </summary>
Public Class TBLFACTURASR
    Inherits TBLFACTURASTMP

    Public Sub New()
        MyBase.New("TBLFACTURASR")
    End Sub

End Class
