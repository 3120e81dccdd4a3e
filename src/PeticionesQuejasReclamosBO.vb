' Holds one case record (dates, client, description, response, corrective action and the people
' who handled, reviewed and approved it) and moves it to and from the CapaDatos data layer.
' Callers set the properties or call Cargar, and Insertar or Modificar then copy all fourteen
' fields into a DAL object and call Save, so fields must be filled before either call. Each method
' creates its own DAL instance and works by Consecutivo, the key passed to every load. Detail rows
' sharing this Consecutivo are read by DetallesPeticionesQuejasReclamosBO.CargarDetalles.
Imports System.Data.SqlClient
Public Class PeticionesQuejasReclamosBO

#Region "Atributos"
    Private _Consecutivo As Integer
    ''' <summary>
    ''' Fecha and FechaSolucion start at the Date default (January 1 of year 1); if never assigned,
    ''' that value is what Insertar and Modificar write.
    ''' </summary>
    Private _Fecha As Date
    Private _Calificacion As String
    Private _MedioRealizoSolicitud As String
    Private _Cliente As String
    Private _DescripcionCaso As String
    Private _DescripcionProceso As String
    Private _RepuestaySolucion As String
    Private _AccionCorrectiva As String
    Private _FechaSolucion As Date
    Private _Remitido As String
    Private _Responsable As String
    Private _Reviso As String
    Private _Aprobo As String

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
    Public Property Calificacion() As String
        Get
            Return _Calificacion
        End Get
        Set(ByVal value As String)
            _Calificacion = value
        End Set
    End Property
    Public Property MedioRealizoSolicitud() As String
        Get
            Return _MedioRealizoSolicitud
        End Get
        Set(ByVal value As String)
            _MedioRealizoSolicitud = value
        End Set
    End Property
    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal value As String)
            _Cliente = value
        End Set
    End Property

    Public Property DescripcionCaso() As String
        Get
            Return _DescripcionCaso
        End Get
        Set(ByVal value As String)
            _DescripcionCaso = value
        End Set
    End Property

    Public Property DescripcionProceso() As String
        Get
            Return _DescripcionProceso
        End Get
        Set(ByVal value As String)
            _DescripcionProceso = value
        End Set
    End Property

    Public Property RepuestaySolucion() As String
        Get
            Return _RepuestaySolucion
        End Get
        Set(ByVal value As String)
            _RepuestaySolucion = value
        End Set
    End Property

    Public Property AccionCorrectiva() As String
        Get
            Return _AccionCorrectiva
        End Get
        Set(ByVal value As String)
            _AccionCorrectiva = value
        End Set
    End Property

    Public Property FechaSolucion() As Date
        Get
            Return _FechaSolucion
        End Get
        Set(ByVal value As Date)
            _FechaSolucion = value
        End Set
    End Property

    Public Property Remitido() As String
        Get
            Return _Remitido
        End Get
        Set(ByVal value As String)
            _Remitido = value
        End Set
    End Property

    Public Property Responsable() As String
        Get
            Return _Responsable
        End Get
        Set(ByVal value As String)
            _Responsable = value
        End Set
    End Property

    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal value As String)
            _Reviso = value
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

#End Region

#Region "Metodos CRUD"

    ''' <summary>
    ''' Adds a new row from all fourteen fields, Consecutivo included, then saves it and returns the
    ''' Consecutivo held by the DAL after Save, which callers can use as the key for detail rows.
    ''' </summary>
    Public Function Insertar() As Integer

        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL

        With objDAL
            .AddNew()

            .Consecutivo = _Consecutivo

            .Fecha = _Fecha

            .Calificacion = _Calificacion

            .MedioRealizoSolicitud = _MedioRealizoSolicitud

            .Cliente = _Cliente

            .DescripcionCaso = _DescripcionCaso

            .DescripcionProceso = _DescripcionProceso

            .RepuestaySolucion = _RepuestaySolucion

            .AccionCorrectiva = _AccionCorrectiva

            .FechaSolucion = _FechaSolucion

            .Remitido = _Remitido

            .Responsable = _Responsable

            .Reviso = _Reviso

            .Aprobo = _Aprobo

            ' Save must come before the Return, so the returned Consecutivo is the one the DAL
            ' holds after the row is written.
            .Save()
            Return .Consecutivo

        End With

    End Function

    ''' <summary>
    ''' Loads the row keyed by the argument and overwrites every column with the object's fields;
    ''' because Consecutivo is copied as well, the row is written with _Consecutivo even when it
    ''' differs from the argument.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)

        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL
        With objDAL
            .LoadByPrimaryKey(Consecutivo)

            .Consecutivo = _Consecutivo

            .Fecha = _Fecha

            .Calificacion = _Calificacion

            .MedioRealizoSolicitud = _MedioRealizoSolicitud

            .Cliente = _Cliente

            .DescripcionCaso = _DescripcionCaso

            .DescripcionProceso = _DescripcionProceso

            .RepuestaySolucion = _RepuestaySolucion

            .AccionCorrectiva = _AccionCorrectiva

            .FechaSolucion = _FechaSolucion

            .Remitido = _Remitido

            .Responsable = _Responsable

            .Reviso = _Reviso

            .Aprobo = _Aprobo

            ' Save commits all fourteen assignments together; without it the loaded row changes
            ' only in memory and the DAL is discarded when the method returns.
            .Save()


        End With


    End Sub

    ''' <summary>
    ''' Loads the row by key, marks it deleted and saves; detail rows with the same Consecutivo are
    ''' not touched here and stay in their own table.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL
        With objDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' True when loading by key filled at least one row, judged by RowCount above zero; the loaded
    ''' values are thrown away rather than copied into the fields.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean

        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL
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
    ''' No Where conditions are added, so Load with "AND" returns every case ordered by Consecutivo
    ''' ascending.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL
        With objDAL

            .Query.AddOrderBy(CapaDatos.PeticionesQuejasReclamosDAL.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)


            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With
    End Function

    ''' <summary>
    ''' The text is wrapped in % signs for a LIKE match on Consecutivo, e.g. "7" becomes "%7%",
    ''' which matches 7, 17, 70 and any other number containing a 7.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal COnsecutivo As String) As DataTable
        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL

        With objDAL
            .Where.Consecutivo.Value = String.Format("%{0}%", COnsecutivo)
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like


            .Query.AddOrderBy(CapaDatos.PeticionesQuejasReclamosDAL.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)

            ' Load runs the query only after the condition and order-by are set; moving it earlier
            ' would return rows without that filter or order.
            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Copies every column of the row with that Consecutivo into the fields, overwriting earlier
    ''' setter values, so a following Modificar writes back the loaded values plus whatever the
    ''' caller changed in between.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim objDAL As New CapaDatos.PeticionesQuejasReclamosDAL

        With objDAL
            .LoadByPrimaryKey(Consecutivo)

            _Consecutivo = .Consecutivo

            _Fecha = .Fecha

            _Calificacion = .Calificacion

            _MedioRealizoSolicitud = .MedioRealizoSolicitud

            _Cliente = .Cliente

            _DescripcionCaso = .DescripcionCaso

            _DescripcionProceso = .DescripcionProceso

            _RepuestaySolucion = .RepuestaySolucion

            _AccionCorrectiva = .AccionCorrectiva

            _FechaSolucion = .FechaSolucion

            _Remitido = .Remitido

            _Responsable = .Responsable

            _Reviso = .Reviso

            _Aprobo = .Aprobo

        End With

    End Sub

#End Region

End Class
