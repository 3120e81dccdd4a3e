' Keeps the values of one row of a detail table in private fields and moves them through
' DetallesVerificacionConductorEstañadoDAL, with a new data-access object in each method. Cargar
' fills the fields by key, while Insertar and Modificar write them back. ListarTodos,
' ListarPorCodigo and CargarDetalles return DataTables, and CargarDetalles groups rows by their
' Consecutivo column. A row can be deleted at once with Eliminar(Id), or deferred: ids queued
' through AgregarDetalleEliminar wait in a shared collection until the parameterless Eliminar
' removes them and clears it.
Imports CapaDatos
Imports MyGeneration.dOOdads


Public Class DetallesVerificacionConductorEstañadoBO

    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Fecha As DateTime
    Private _Hora As DateTime
    Private _Punta1L As String
    Private _Punta2L As String
    Private _Punta1D As String
    Private _Punta2D As String
    Private _Responsable As String
    Private _IdEnsamblado As String
    ''' <summary>
    ''' Ids waiting for the parameterless Eliminar. The property exposes this same object, so
    ''' additions made through it are deleted as well.
    ''' </summary>
    Private _DetallesEliminados As Collection = New Collection

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only queues the id; nothing is removed until the parameterless Eliminar runs.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub


    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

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

    Public Property Hora() As DateTime
        Get
            Return _Hora
        End Get
        Set(ByVal Value As DateTime)
            _Hora = Value
        End Set
    End Property

    Public Property Punta1L() As String
        Get
            Return _Punta1L
        End Get
        Set(ByVal Value As String)
            _Punta1L = Value
        End Set
    End Property

    Public Property Punta2L() As String
        Get
            Return _Punta2L
        End Get
        Set(ByVal Value As String)
            _Punta2L = Value
        End Set
    End Property

    Public Property Punta1D() As String
        Get
            Return _Punta1D
        End Get
        Set(ByVal Value As String)
            _Punta1D = Value
        End Set
    End Property

    Public Property Punta2D() As String
        Get
            Return _Punta2D
        End Get
        Set(ByVal Value As String)
            _Punta2D = Value
        End Set
    End Property

    Public Property Responsable() As String
        Get
            Return _Responsable
        End Get
        Set(ByVal Value As String)
            _Responsable = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes Id explicitly along with the other fields, so the caller must set Id before calling.
    ''' Nothing is read back into the instance after Save.
    ''' </summary>
    Public Sub Insertar()

        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Hora = _Hora
            .Punta1L = _Punta1L
            .Punta2L = _Punta2L
            .Punta1D = _Punta1D
            .Punta2D = _Punta2D
            .Responsable = _Responsable
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Updates only the date, the time, the four Punta values and Responsable on the row keyed by
    ''' the argument. Id and Consecutivo keep their stored values, so this method cannot move a row
    ''' to another Consecutivo.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)

        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .LoadByPrimaryKey(Id)
            .Fecha = _Fecha
            .Hora = _Hora
            .Punta1L = _Punta1L
            .Punta2L = _Punta2L
            .Punta1D = _Punta1D
            .Punta2D = _Punta2D
            .Responsable = _Responsable
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Deletes a single row immediately by key, without using the queue.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)

        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Answers by attempting a key load. For example, an id absent from the table loads no rows, so
    ''' RowCount is 0 and the result is False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .LoadByPrimaryKey(Id)
        End With
        If oDetallesVerificacionConductorEstañadoDAL.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .Query.AddOrderBy("Id", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Takes no argument and builds the filter from this instance's Id as a LIKE pattern. Id 5
    ''' gives "%5%", which matches 5, 15, 50 and 105, so Id must be set before calling.
    ''' </summary>
    Public Function ListarPorCodigo() As DataTable
        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("Id", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Copies the stored row with the given key into every field.
    ''' </summary>
    Public Sub Cargar(ByVal Id As Integer)
        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Hora = .Hora
            _Punta1L = .Punta1L
            _Punta2L = .Punta2L
            _Punta1D = .Punta1D
            _Punta2D = .Punta2D
            _Responsable = .Responsable
        End With
    End Sub

    ''' <summary>
    ''' Each queued id is loaded through a Where filter, whatever the filter loaded is marked
    ''' deleted, and the entity is saved. The queue is cleared only after every id has gone through
    ''' without an exception.
    ''' </summary>
    Public Sub Eliminar()
        Dim oTransacciones As New Transacciones
        For Each Id As String In _DetallesEliminados
            Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
            With oDetallesVerificacionConductorEstañadoDAL
                .Where.Id.Value = Id
                .Query.AddOrderBy("Id", WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next
        _DetallesEliminados.Clear()
    End Sub

    ''' <summary>
    ''' Returns all rows carrying the given Consecutivo, in ascending Id order. A value with no rows
    ''' gives an empty table.
    ''' </summary>
    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim oDetallesVerificacionConductorEstañadoDAL As New DetallesVerificacionConductorEstañadoDAL
        With oDetallesVerificacionConductorEstañadoDAL
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("Id", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With

    End Function


End Class
