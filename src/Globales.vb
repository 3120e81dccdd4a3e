''' <summary>
''' Holds the current user and group as Shared properties, so every part of the program reads and
''' writes the same two values.
''' </summary>
Public Class Globales

    Private Shared _Usuario As String
    Public Shared Property Usuario() As String
        Get
            Return _Usuario
        End Get
        Set(ByVal Value As String)
            _Usuario = Value
        End Set
    End Property

    Private Shared _Grupo As String
    Public Shared Property Grupo() As String
        Get
            Return _Grupo
        End Get
        Set(ByVal Value As String)
            _Grupo = Value
        End Set
    End Property

End Class
