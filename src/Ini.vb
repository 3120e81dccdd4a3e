' Reads and writes the first row of TBLINICIO through the connection string named
' MiConnectionString2, and asks a web service whether the system is locked for the stored Nit.
' Lock first loads Nit and Valor with CargarIni, then stores 1 in Valor when the service answers
' 1. UnLock skips that load, so Nit must already be set, and it stores 0 when the service answers
' 0.
Imports System
Imports System.Configuration
Imports MyGeneration.dOOdads

Public Class Ini
    Private _Nit As String
    Private _Valor As Int32
    Public Property Nit() As String
        Get
            Return Me._Nit
        End Get
        Set(ByVal value As String)
            Me._Nit = value
        End Set
    End Property

    Public Property Valor() As Int32
        Get
            Return Me._Valor
        End Get
        Set(ByVal value As Int32)
            Me._Valor = value
        End Set
    End Property

    Public Sub Lock()

        Me.CargarIni()
        Dim Webservice As New com.zensatro.Service1

        If Webservice.LockSystem(Me._Nit) = 1 Then
            'Bloquea el sistema
            Me.Modificar(Me.Nit, 1)
        End If
    End Sub

    Public Sub UnLock()
        Dim Webservice As New com.zensatro.Service1

        If Webservice.LockSystem(Me._Nit) = 0 Then
            Me.Modificar(Me.Nit, 0)
        End If
    End Sub

    Public Sub Modificar(ByVal Nit As String, ByVal Valor As Int32)
        Dim Entidad As New CapaDatos.TBLINICIO
        With Entidad
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString
            .LoadByPrimaryKey(Nit)
            .Valor = Valor
            .Save()
        End With
    End Sub

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim Entidad As New CapaDatos.TBLEMPRESAS
        With Entidad
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString
            ' Builds a prefix match: "Ab" becomes "Ab%", so only names starting with Ab are
            ' returned.
            .Where.Nombre.Value = String.Format("{0}%", Nombre)
            .Where.Nombre.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("nombre", WhereParameter.Dir.ASC)
            .Query.Load()

            ' Returns the entity's underlying table itself, not a copy.
            Return .DefaultView.Table
        End With

    End Function

    Public Sub CargarIni()
        Dim Entidad As New CapaDatos.TBLINICIO

        With Entidad
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString
            .Query.Load()
            Me._Nit = .Nit
            Me._Valor = .Valor
            Me._Nit = .Nit
        End With
    End Sub

End Class
