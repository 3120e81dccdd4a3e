' Holds one ControlTemperaturaInyectoraDAL record in private fields and moves it to and from the
' database. Every method builds a new data object for its own call, so the fields are the only
' state kept between calls. Cargar reads a row into the fields and Insertar or Modificar write the
' fields out. The other methods take the key as a parameter or read whole lists, and none of them
' touch the fields.
Imports System
Imports CapaDatos
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI
Imports MyGeneration.dOOdads

Public Class ControlTemperaturaInyectoraBO
#Region "Atributos"
    Private _Consecutivo As Integer
    Private _Fecha As DateTime
    Private _Tipo As String
    Private _Reviso As String
    Private _Aprobo As String
    Private _Observaciones As String

#End Region

#Region "Propiedades"
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal Value As Integer)
            _Consecutivo = Value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As String)
            _Tipo = Value
        End Set
    End Property

    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal Value As String)
            _Reviso = Value
        End Set
    End Property

    Public Property Aprobo() As String
        Get
            Return _Aprobo
        End Get
        Set(ByVal Value As String)
            _Aprobo = Value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property

#End Region

#Region "Funciones"
''' <summary>
''' AddNew starts a blank row, all six fields are copied in with Consecutivo included, and one Save
''' stores the row; the returned key is read from the data object after Save.
''' </summary>
Public Function Insertar() As Integer
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Tipo = _Tipo
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Observaciones = _Observaciones
            .Save()
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' The parameter only selects the row. All columns but Consecutivo are overwritten from
    ''' this object's fields, so load with Cargar or set every property first.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        ' LoadByPrimaryKey on the parameter picks the row. The next assignment also writes
        ' _Consecutivo into the key column, so the stored key becomes _Consecutivo whenever the
        ' two values differ.
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Tipo = _Tipo
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Observaciones = _Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Works from the parameter alone: the row with that key is loaded, flagged with MarkAsDeleted
    ''' and removed by Save.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loading by primary key yields one row or none, so RowCount &gt; 0 is True exactly when a row
    ''' with this key exists.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .LoadByPrimaryKey(Consecutivo)
            If _ControlTemperaturaInyectoraDAL.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns all rows, ascending by Consecutivo, as a new DataTable built from the data object's
    ''' DefaultView.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .Query.AddOrderBy(ControlTemperaturaInyectoraDAL.ColumnNames.Consecutivo, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The match uses LIKE on %n%, so 7 returns every row whose key contains 7, such as 7, 17 and
    ''' 70, not only the row equal to 7.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(ControlTemperaturaInyectoraDAL.ColumnNames.Consecutivo, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Replaces all six fields with the columns of the row with this key, which is the usual step
    ''' before changing properties and calling Modificar.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim _ControlTemperaturaInyectoraDAL = New ControlTemperaturaInyectoraDAL()
        With _ControlTemperaturaInyectoraDAL
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Tipo = .Tipo
            _Reviso = .Reviso
            _Aprobo = .Aprobo
            _Observaciones = .Observaciones
        End With
    End Sub


#End Region
End Class
