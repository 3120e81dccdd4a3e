' Wraps one record of ControlProcesoInyeccionDAL as a business object whose private fields mirror
' the record's columns one to one. Every method creates its own ControlProcesoInyeccionDAL, so no
' data object outlives a call, and this object's fields are the only state kept between calls.
' Cargar fills the fields from a stored row, and Insertar or Modificar copy them back, so a
' typical edit is Cargar, then changing properties, then Modificar. ValidarExistencia, ListarTodos
' and ListarPorCodigo only read and leave the fields untouched, and Eliminar works from its
' parameter alone.
Imports System
Imports CapaDatos
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI
Imports MyGeneration.dOOdads

Public Class ControlProcesoInyeccionBO
#Region "Atributos"
    ''' <summary>
    ''' Key of the record: Cargar sets it from the loaded row, and both Insertar and Modificar write
    ''' it into the Consecutivo column.
    ''' </summary>
    Private _Consecutivo As Integer
    Private _FechaInicio As DateTime
    Private _FechaFinal As DateTime
    Private _NumeroOrden As String
    Private _NumeroLotePolicarbonato As String
    Private _Unidades As Decimal
    Private _Tipo As String
    Private _Operario As String
    Private _Reviso As String
    Private _Aprobo As String
    Private _Observaciones As String

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' The properties store and return values with no checks, and nothing reaches the database
    ''' until Insertar or Modificar runs.
    ''' </summary>
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal Value As Integer)
            _Consecutivo = Value
        End Set
    End Property

    Public Property FechaInicio() As DateTime
        Get
            Return _FechaInicio
        End Get
        Set(ByVal Value As DateTime)
            _FechaInicio = Value
        End Set
    End Property

    Public Property FechaFinal() As DateTime
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaFinal = Value
        End Set
    End Property

    Public Property NumeroOrden() As String
        Get
            Return _NumeroOrden
        End Get
        Set(ByVal Value As String)
            _NumeroOrden = Value
        End Set
    End Property

    Public Property NumeroLotePolicarbonato() As String
        Get
            Return _NumeroLotePolicarbonato
        End Get
        Set(ByVal Value As String)
            _NumeroLotePolicarbonato = Value
        End Set
    End Property

    Public Property Unidades() As Decimal
        Get
            Return _Unidades
        End Get
        Set(ByVal Value As Decimal)
            _Unidades = Value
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

    Public Property Operario() As String
        Get
            Return _Operario
        End Get
        Set(ByVal Value As String)
            _Operario = Value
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
''' Writes a new row from the current fields. It returns Consecutivo as the data object holds it
''' after Save: the number the database gave the row.
''' </summary>
Public Function Insertar() As Integer
        ' AddNew starts a blank row in a new data object, every column including Consecutivo is
        ' set from the fields, and a single Save writes the row.
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .AddNew()
            .Consecutivo = _Consecutivo
            .FechaInicio = _FechaInicio
            .FechaFinal = _FechaFinal
            .NumeroOrden = _NumeroOrden
            .NumeroLotePolicarbonato = _NumeroLotePolicarbonato
            .Unidades = _Unidades
            .Tipo = _Tipo
            .Operario = _Operario
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Observaciones = _Observaciones
            .Save()
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' The parameter only chooses which row LoadByPrimaryKey brings in. The assignments below
    ''' overwrite every column from this object's fields, the key included, so a different
    ''' _Consecutivo replaces the loaded row's key. Fields never set carry their defaults, 0 for
    ''' Unidades and Nothing for the strings.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .FechaInicio = _FechaInicio
            .FechaFinal = _FechaFinal
            .NumeroOrden = _NumeroOrden
            .NumeroLotePolicarbonato = _NumeroLotePolicarbonato
            .Unidades = _Unidades
            .Tipo = _Tipo
            .Operario = _Operario
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Observaciones = _Observaciones
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the one row with this key, flags it with MarkAsDeleted and lets Save issue the delete;
    ''' this object's fields are neither read nor changed.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loading by primary key fills at most one row, so RowCount is 1 when the key is stored and 0
    ''' when it is not, and the comparison turns that into True or False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Consecutivo)
            If _ControlProcesoInyeccionDAL.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Loads every row sorted by Consecutivo ascending; DefaultView.ToTable builds a new DataTable
    ''' from the view, so the caller gets rows detached from the data object.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .Query.AddOrderBy(ControlProcesoInyeccionDAL.ColumnNames.Consecutivo, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The number becomes a LIKE pattern, so rows match by containment, not equality: Consecutivo
    ''' 12 becomes %12% and returns rows whose key contains 12, such as 12, 112 or 120, sorted
    ''' ascending.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(ControlProcesoInyeccionDAL.ColumnNames.Consecutivo, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies each column of the row with this key into the fields, replacing whatever the
    ''' properties held, so a later Modificar writes the same values back unless properties change
    ''' in between.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim _ControlProcesoInyeccionDAL = New ControlProcesoInyeccionDAL()
        With _ControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _FechaInicio = .FechaInicio
            _FechaFinal = .FechaFinal
            _NumeroOrden = .NumeroOrden
            _NumeroLotePolicarbonato = .NumeroLotePolicarbonato
            _Unidades = .Unidades
            _Tipo = .Tipo
            _Operario = .Operario
            _Reviso = .Reviso
            _Aprobo = .Aprobo
            _Observaciones = .Observaciones
        End With
    End Sub


#End Region
End Class
