Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Closes the message boxes that some jobs end in, so a test can run through them: while it is
''' open, every box shown is closed as soon as it appears, and counted.
''' </summary>
Public Class Dialogos
    Implements IDisposable

    Public Cerrados As Integer
    Private Activo As Boolean = True
    Private ReadOnly Hilo As Thread

    Public Sub New()
        Hilo = New Thread(AddressOf Vigilar) With {.IsBackground = True}
        Hilo.Start()
    End Sub

    Private Sub Vigilar()
        While Activo
            For Each Ventana As Form In Application.OpenForms.Cast(Of Form)().ToList()
                Ventana.BeginInvoke(Sub()
                                        Interlocked.Increment(Cerrados)
                                        Ventana.Close()
                                    End Sub)
            Next
            Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Activo = False
        Hilo.Join()
    End Sub

End Class
