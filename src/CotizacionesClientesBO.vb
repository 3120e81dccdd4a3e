' Keeps one customer quotation's four values (Consecutivo, Fecha, Cliente, Aprobo) in private
' fields. Each method moves them to or from the database through its own new
' CotizacionesClientesDAL. Set the properties before calling Insertar or Modificar. Cargar fills
' the properties from the row with the given key. The delete, existence check and list methods
' work only from their arguments and leave the fields unchanged.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class CotizacionesClientesBO

	Private _Consecutivo As Integer
	Private _Fecha As Date
    Private _Cliente As String
    Private _Aprobo As String

    Public Property Consecutivo() As Integer
        Get
            Return Me._Consecutivo
        End Get
        Set(ByVal Value As Integer)
            Me._Consecutivo = Value
        End Set
    End Property

    Public Property Fecha() As Date
		Get
			Return Me._Fecha
		End Get
		Set(ByVal Value As Date)
			Me._Fecha = Value
		End Set
	End Property

    Public Property Cliente() As String
        Get
            Return Me._Cliente
        End Get
        Set(ByVal Value As String)
            Me._Cliente = Value
        End Set
    End Property

    Public Property Aprobo() As String
        Get
            Return Me._Aprobo
        End Get
        Set(ByVal Value As String)
            Me._Aprobo = Value
        End Set
    End Property

#Region "Metodos"
    ''' <summary>
    ''' Adds one row from the four fields. After Save it reads Consecutivo back from the DAL and
    ''' returns it, so the caller gets the key the saved row holds.
    ''' </summary>
    Public Function Insertar() As Integer
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL


        With dtauCotizacionesClientes
            .AddNew()
            .Consecutivo = Me._Consecutivo

            .Fecha = Me._Fecha
            .Cliente = Me._Cliente
            .Aprobo = Me._Aprobo
            .Save()
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' The argument selects the row. Me._Consecutivo is assigned too, but the key, numbered by the
    ''' database, never changes.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL

        With dtauCotizacionesClientes
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = Me._Consecutivo
            .Fecha = Me._Fecha
            .Cliente = Me._Cliente
            .Aprobo = Me._Aprobo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by key and flags it with MarkAsDeleted, then Save sends the delete. The
    ''' properties of this object keep their values.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL

        With dtauCotizacionesClientes
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when LoadByPrimaryKey found at least one row and False for a key with no row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL

        With dtauCotizacionesClientes
            .LoadByPrimaryKey(Consecutivo)
            If dtauCotizacionesClientes.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns every row in ascending Consecutivo order. ToTable copies the view into a new
    ''' DataTable, so edits to the result do not reach the DAL.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL

        With dtauCotizacionesClientes
            .Query.AddOrderBy(CotizacionesClientesDAL.ColumnNames.Consecutivo, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Runs a text search on the key by wrapping the argument as %value%. For example, "12" becomes
    ''' %12%, and the LIKE filter matches any key whose text contains those digits, such as 12, 112
    ''' or 120.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As String) As DataTable
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL
        With dtauCotizacionesClientes
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(CotizacionesClientesDAL.ColumnNames.Consecutivo, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function


    ''' <summary>
    ''' Copies the four columns of the row with this key into the fields, overwriting whatever the
    ''' properties held before.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim dtauCotizacionesClientes As New CotizacionesClientesDAL

        With dtauCotizacionesClientes
            .LoadByPrimaryKey(Consecutivo)
            Me._Consecutivo = .Consecutivo
            Me._Fecha = .Fecha
            Me._Cliente = .Cliente
            Me._Aprobo = .Aprobo
        End With
    End Sub

#End Region
End Class
