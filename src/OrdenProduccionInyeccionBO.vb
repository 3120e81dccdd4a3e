' Holds one production order record (dates, people, reference, type, lot and unit quantities) and
' moves it to and from the CapaDatos data layer through a data-access object. Callers set the
' properties or call Cargar, then Insertar or Modificar copy all twelve fields into a DAL object
' and Save it; the object's fields are the only state carried between calls. Every method builds
' its own DAL instance and loads by Consecutivo, the key used throughout. Listings return a
' DataTable copied from the DAL's default view and sorted by Consecutivo ascending.
Imports System.Data.SqlClient
Public Class OrdenProduccionInyeccionBO

#Region "Atributos"
    Private _Consecutivo As Integer
    ''' <summary>
    ''' Date fields start at the Date default (January 1 of year 1) until set, and Insertar or
    ''' Modificar write that value as it stands when no date was assigned.
    ''' </summary>
    Private _Fecha As Date
    Private _Ejecuta As String
    Private _Aprobo As String
    Private _Referencia As String
    Private _FechaEntregada As Date
    Private _FechaDespachada As Date
    Private _Tipo As String
    ''' <summary>
    ''' The quantities are Decimal, so fractional amounts are kept; the class does no arithmetic
    ''' linking the programmed, missing and dispatched quantities.
    ''' </summary>
    Private _CantidadProgramada As Decimal
    Private _LotePolicarbonato As String
    Private _UnidadesFaltantes As Decimal
    Private _UnidadesDespachadas As Decimal
#End Region

#Region "Metodos Generador"
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property
    Public Property Ejecuta() As String
        Get
            Return _Ejecuta
        End Get
        Set(ByVal value As String)
            _Ejecuta = value
        End Set
    End Property
    Public Property Aprobo() As String
        Get
            Return _Aprobo
        End Get
        Set(ByVal value As String)
            _Aprobo = value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Public Property FechaEntregada() As Date
        Get
            Return _FechaEntregada
        End Get
        Set(ByVal value As Date)
            _FechaEntregada = value
        End Set
    End Property

    Public Property FechaDespachada() As Date
        Get
            Return _FechaDespachada
        End Get
        Set(ByVal value As Date)
            _FechaDespachada = value
        End Set
    End Property

    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal value As String)
            _Tipo = value
        End Set
    End Property

    Public Property CantidadProgramada() As Decimal
        Get
            Return _CantidadProgramada
        End Get
        Set(ByVal value As Decimal)
            _CantidadProgramada = value
        End Set
    End Property

    Public Property LotePolicarbonato() As String
        Get
            Return _LotePolicarbonato
        End Get
        Set(ByVal value As String)
            _LotePolicarbonato = value
        End Set
    End Property

    Public Property UnidadesFaltantes() As Decimal
        Get
            Return _UnidadesFaltantes
        End Get
        Set(ByVal value As Decimal)
            _UnidadesFaltantes = value
        End Set
    End Property

    Public Property UnidadesDespachadas() As Decimal
        Get
            Return _UnidadesDespachadas
        End Get
        Set(ByVal value As Decimal)
            _UnidadesDespachadas = value

        End Set
    End Property
#End Region

#Region "Metodos CRUD"

    ''' <summary>
    ''' Adds a new row from the fields, Consecutivo included, saves it, and returns the Consecutivo
    ''' the DAL holds after Save, which the caller can use as the record's key.
    ''' </summary>
    Public Function Insertar() As Integer

        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL

        With objDAL
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Ejecuta = _Ejecuta
            .Aprobo = _Aprobo
            .Referencia = _Referencia
            .FechaEntregada = _FechaEntregada
            .FechaDespachada = _FechaDespachada
            .Tipo = _Tipo
            .CantidadProgramada = _CantidadProgramada
            .LotePolicarbonato = _LotePolicarbonato
            .UnidadesFaltantes = _UnidadesFaltantes
            .UnidadesDespachadas = _UnidadesDespachadas
            .Save()

            Return .Consecutivo

        End With

    End Function

    ''' <summary>
    ''' Loads the row keyed by the argument and overwrites every column with the object's fields
    ''' before Save; since Consecutivo is copied too, the row is written with _Consecutivo even when
    ''' it differs from the argument.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)

        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL
        With objDAL
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Ejecuta = _Ejecuta
            .Aprobo = _Aprobo
            .Referencia = _Referencia
            .FechaEntregada = _FechaEntregada
            .FechaDespachada = _FechaDespachada
            .Tipo = _Tipo
            .CantidadProgramada = _CantidadProgramada
            .LotePolicarbonato = _LotePolicarbonato
            .UnidadesFaltantes = _UnidadesFaltantes
            .UnidadesDespachadas = _UnidadesDespachadas
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Loads by key, marks the row deleted and saves in one step; the fields on this object keep
    ''' their values afterwards.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL
        With objDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' True when loading by key produced at least one row, judged by RowCount; the loaded values
    ''' are not copied into the fields.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean

        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL
        With objDAL
            .LoadByPrimaryKey(Consecutivo)
            If (objDAL.RowCount > 0) Then
                Return True
            Else
                Return False
            End If

        End With

    End Function

    ''' <summary>
    ''' With no Where conditions set, Load returns every order; the "AND" joining argument only
    ''' matters once conditions are added.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL
        With objDAL
            .Query.AddOrderBy(CapaDatos.OrdenProduccionInyeccionDAL.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)

            ' Load executes the built query; the order-by must be added before this call or it is
            ' not part of the query.
            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With
    End Function

    ''' <summary>
    ''' The integer is passed to a LIKE condition without any % wildcards, so LIKE matches only the
    ''' whole value: 15 finds the order 15 but not 150.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL

        With objDAL

            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.OrdenProduccionInyeccionDAL.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)

            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Fills every field from the row with that Consecutivo, so a following Modificar writes back
    ''' the loaded values plus whatever the caller changed in between.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim objDAL As New CapaDatos.OrdenProduccionInyeccionDAL

        With objDAL
            .LoadByPrimaryKey(Consecutivo)

            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Ejecuta = .Ejecuta
            _Aprobo = .Aprobo
            _Referencia = .Referencia
            _FechaEntregada = .FechaEntregada
            _FechaDespachada = .FechaDespachada
            _Tipo = .Tipo
            _CantidadProgramada = .CantidadProgramada
            _LotePolicarbonato = .LotePolicarbonato
            _UnidadesFaltantes = .UnidadesFaltantes
            _UnidadesDespachadas = .UnidadesDespachadas

        End With

    End Sub

#End Region

End Class
