Imports System.Configuration

''' <summary>
''' The connection string of the company database that every entity uses unless it is given one.
''' Until a caller sets it, it is the application's MiConnectionString. A module, so that its
''' Conexion can be named alone.
''' </summary>
Public Module Conectar

    Private _Conexion As String

    Public Property Conexion() As String
        Get
            If String.IsNullOrEmpty(_Conexion) Then Return ConfigurationManager.ConnectionStrings("MiConnectionString").ConnectionString
            Return _Conexion
        End Get
        Set(ByVal Value As String)
            _Conexion = Value
        End Set
    End Property

End Module
