' Keeps the link between a user and a point-of-sale terminal in the TPVAsignadas table, looked up
' by the user and terminal pair. Each method creates its own data object, so the class only
' carries the two values between calls. Modificar, Eliminar, ValidarExistencia and Cargar take the
' terminal first, but pass the user first to LoadByPrimaryKey.
Option Strict Off

Imports System.Data.SqlClient
Imports System.Data

Imports CapaDatos

Public Class TerminalesAsignadas

#Region "Atributos"

    Private _Usuario As String
    Private _Terminal As String

#End Region

#Region "Propiedades"

    Public Property Usuario() As String
        Get
            Return _Usuario
        End Get
        Set(ByVal value As String)
            _Usuario = value
        End Set
    End Property

    Public Property Terminal() As String
        Get
            Return _Terminal
        End Get
        Set(ByVal value As String)
            _Terminal = value
        End Set
    End Property

#End Region

#Region "Metodos"

    Public Sub Insertar()
        Dim r As New TPVAsignadas
        With r
            .AddNew()
            .Usuario = Me._Usuario
            .Terminal = Me._Terminal
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Finds the row by the old pair given as arguments and writes the pair held in the fields,
    ''' which lets a caller change either half of the key.
    ''' </summary>
    Public Sub Modificar(ByVal Terminal As String, ByVal Usuario As String)
        Dim r As New TPVAsignadas
        With r
            .LoadByPrimaryKey(Usuario, Terminal)
            .Usuario = Me._Usuario
            .Terminal = Me._Terminal
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Terminal As String, ByVal Usuario As String)
        Dim r As New TPVAsignadas
        With r
            .LoadByPrimaryKey(Usuario, Terminal)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when the primary key lookup loaded at least one row for the pair.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Terminal As String, ByVal Usuario As String) As Boolean
        Dim r As New TPVAsignadas
        With r
            .LoadByPrimaryKey(Usuario, Terminal)
            If r.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Lists all assignments sorted by terminal; ListarPorUsuario narrows the same query to one
    ''' user.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim r As New TPVAsignadas
        With r
            .Query.AddOrderBy("Terminal", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return r.DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorUsuario(ByVal Usuario As String) As DataTable
        Dim r As New TPVAsignadas
        With r
            .Where.Usuario.Value = Usuario
            .Where.Usuario.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("Terminal", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return r.DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies the stored pair into the fields, after which Modificar can be called with that same
    ''' pair as the old key.
    ''' </summary>
    Public Sub Cargar(ByVal Terminal As String, ByVal Usuario As String)
        Dim r As New TPVAsignadas
        With r
            .LoadByPrimaryKey(Usuario, Terminal)
            _Usuario = .Usuario
            _Terminal = .Terminal
        End With
    End Sub

#End Region

End Class
