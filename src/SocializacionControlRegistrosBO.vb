' Moves one record keyed by the integer Consecutivo between thirteen private fields and the
' SocializacionControlRegistrosDAL object from CapaDatos. Insertar and Modificar copy every field
' onto a new DAL instance and Save, and Cargar fills every field from a stored row. Eliminar,
' ValidarExistencia and the two list methods work only through their arguments. No method reads
' another's DAL object, so a typical edit is Cargar, then change properties, then Modificar with
' the same key.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class SocializacionControlRegistrosBO


#Region "Variables"
    Private _Consecutivo As Integer
    Private _Fecha As DateTime
    ''' <summary>
    ''' TipoSolicitud and TipoArchivoDocumento hold integer codes that are written to and read from
    ''' the DAL as they are; this class does no range check on them.
    ''' </summary>
    Private _TipoSolicitud As Integer
    Private _TipoArchivoDocumento As Integer
    Private _Solicitante As String
    Private _Cargo As String
    Private _CambiosRealizar As String
    Private _RazonSolicitud As String
    Private _JustificacionRechazo As String
    ''' <summary>
    ''' AproboSolicitud is an Integer, while Aprobo below is a String; both are copied separately in
    ''' every insert, update and load.
    ''' </summary>
    Private _AproboSolicitud As Integer
    Private _Elaboro As String
    Private _Reviso As String
    Private _Aprobo As String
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

    Public Property TipoSolicitud() As Integer
        Get
            Return _TipoSolicitud
        End Get
        Set(ByVal Value As Integer)
            _TipoSolicitud = Value
        End Set
    End Property

    Public Property TipoArchivoDocumento() As Integer
        Get
            Return _TipoArchivoDocumento
        End Get
        Set(ByVal Value As Integer)
            _TipoArchivoDocumento = Value
        End Set
    End Property

    Public Property Solicitante() As String
        Get
            Return _Solicitante
        End Get
        Set(ByVal Value As String)
            _Solicitante = Value
        End Set
    End Property

    Public Property Cargo() As String
        Get
            Return _Cargo
        End Get
        Set(ByVal Value As String)
            _Cargo = Value
        End Set
    End Property

    Public Property CambiosRealizar() As String
        Get
            Return _CambiosRealizar
        End Get
        Set(ByVal Value As String)
            _CambiosRealizar = Value
        End Set
    End Property

    Public Property RazonSolicitud() As String
        Get
            Return _RazonSolicitud
        End Get
        Set(ByVal Value As String)
            _RazonSolicitud = Value
        End Set
    End Property

    Public Property JustificacionRechazo() As String
        Get
            Return _JustificacionRechazo
        End Get
        Set(ByVal Value As String)
            _JustificacionRechazo = Value
        End Set
    End Property

    Public Property AproboSolicitud() As Integer
        Get
            Return _AproboSolicitud
        End Get
        Set(ByVal Value As Integer)
            _AproboSolicitud = Value
        End Set
    End Property

    Public Property Elaboro() As String
        Get
            Return _Elaboro
        End Get
        Set(ByVal Value As String)
            _Elaboro = Value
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

#End Region

#Region "Métodos CRUD"
    ''' <summary>
    ''' Unlike the RegistroProductoNoConformeBO version, this returns nothing, so a caller that
    ''' needs the stored key must already have set Consecutivo.
    ''' </summary>
    Public Sub Insertar()
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .TipoSolicitud = _TipoSolicitud
            .TipoArchivoDocumento = _TipoArchivoDocumento
            .Solicitante = _Solicitante
            .Cargo = _Cargo
            .CambiosRealizar = _CambiosRealizar
            .RazonSolicitud = _RazonSolicitud
            .JustificacionRechazo = _JustificacionRechazo
            .AproboSolicitud = _AproboSolicitud
            .Elaboro = _Elaboro
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row named by the argument and overwrites all thirteen columns, Consecutivo
    ''' included, so a differing _Consecutivo changes that row's key. Fields never set keep their
    ''' defaults (0, Nothing or DateTime.MinValue), and those are written too.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .TipoSolicitud = _TipoSolicitud
            .TipoArchivoDocumento = _TipoArchivoDocumento
            .Solicitante = _Solicitante
            .Cargo = _Cargo
            .CambiosRealizar = _CambiosRealizar
            .RazonSolicitud = _RazonSolicitud
            .JustificacionRechazo = _JustificacionRechazo
            .AproboSolicitud = _AproboSolicitud
            .Elaboro = _Elaboro
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The row must be loaded before MarkAsDeleted so there is a row to flag; Save then sends the
    ''' delete to the database.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            .LoadByPrimaryKey(Consecutivo)
            ' Returns True only when the key lookup loaded a row.
            If oSocializacionControlRegistrosDAL.RowCount > 0 Then
                Return True
            Else : Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            ' Returns every row, ordered by Consecutivo ascending; ToTable copies the view into a
            ' new DataTable detached from the DAL object.
            .Query.AddOrderBy("Consecutivo", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The search text is a String and is wrapped in % on both sides for Like, so "12" matches
    ''' stored keys such as 12, 112 and 120.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As String) As DataTable
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("Consecutivo", WhereParameter.Dir.ASC)
            ' Sorting is set before Load so the query returns rows already ordered by Consecutivo.
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Replaces all thirteen fields with the row's values; call it before setting only some
    ''' properties and calling Modificar, or the other fields are saved with their defaults.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim oSocializacionControlRegistrosDAL As New SocializacionControlRegistrosDAL
        With oSocializacionControlRegistrosDAL
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _TipoSolicitud = .TipoSolicitud
            _TipoArchivoDocumento = .TipoArchivoDocumento
            _Solicitante = .Solicitante
            _Cargo = .Cargo
            _CambiosRealizar = .CambiosRealizar
            _RazonSolicitud = .RazonSolicitud
            _JustificacionRechazo = .JustificacionRechazo
            _AproboSolicitud = .AproboSolicitud
            _Elaboro = .Elaboro
            _Reviso = .Reviso
            _Aprobo = .Aprobo
        End With
    End Sub

#End Region

End Class
