''' <summary>
''' Manages detail rows through CapaDatos.DetallesContactoFotoCeldasDAL. Each row has its own Id, a
''' Consecutivo shared with a parent record, and Fecha, NumeroLote, Nombre, Hora and the decimals A,
''' B and C. The single-row methods take an Id, build a fresh DAL object on each call, and share
''' nothing but the fields. The class also keeps a queue of Ids: AgregarDetalleEliminar adds to it,
''' and the parameterless Eliminar deletes each queued row and then empties the queue, so several
''' removals can be gathered and applied together. CargarDetalles returns every detail of one
''' Consecutivo.
''' </summary>
Public Class DetallesContactoFotoCeldasBO

    Private _IdEnsamblado As String

    ''' <summary>
    ''' Holds the queued Ids until Eliminar() runs and clears it. The Add call uses no key, so
    ''' queuing the same Id twice leaves two entries.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            ' Returns the collection itself, not a copy, so a caller can read or change the queue
            ' directly.
            Return _DetallesEliminados
        End Get
    End Property

    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Private _Consecutivo As Integer
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal Value As Integer)
            _Consecutivo = Value
        End Set
    End Property

    Private _Fecha As Date
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property

    Private _NumeroLote As String
    Public Property NumeroLote() As String
        Get
            Return _NumeroLote
        End Get
        Set(ByVal Value As String)
            _NumeroLote = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _Hora As Date
    Public Property Hora() As Date
        Get
            Return _Hora
        End Get
        Set(ByVal Value As Date)
            _Hora = Value
        End Set
    End Property

    Private _A As Decimal
    Public Property A() As Decimal
        Get
            Return _A
        End Get
        Set(ByVal Value As Decimal)
            _A = Value
        End Set
    End Property

    Private _B As Decimal
    Public Property B() As Decimal
        Get
            Return _B
        End Get
        Set(ByVal Value As Decimal)
            _B = Value
        End Set
    End Property

    Private _C As Decimal
    Public Property C() As Decimal
        Get
            Return _C
        End Get
        Set(ByVal Value As Decimal)
            _C = Value
        End Set
    End Property

    Public Sub Insertar()
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            ' Id is not assigned here, only Consecutivo and the other fields. Consecutivo must
            ' hold the parent's number for CargarDetalles to find the new row later.
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .NumeroLote = _NumeroLote
            .Nombre = _Nombre
            .Hora = _Hora
            .A = _A
            .B = _B
            .C = _C
            .Save()
        End With
    End Sub

    Public Sub Modificar(ByVal Id As Integer)
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            ' The argument selects the row. Consecutivo and Id keep their stored values, so
            ' Modificar never moves a detail to another parent.
            .LoadByPrimaryKey(Id)
            .Fecha = _Fecha
            .NumeroLote = _NumeroLote
            .Nombre = _Nombre
            .Hora = _Hora
            .A = _A
            .B = _B
            .C = _C
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Id As Integer)
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            .LoadByPrimaryKey(Id)
            ' The loaded row is flagged, and Save performs the delete.
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            .LoadByPrimaryKey(Id)
        End With
        ' Returns True when loading by Id returned at least one row.
        If DetallesContactoFotoCeldas.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            ' Returns all details in ascending order of Id as a new DataTable.
            .Query.AddOrderBy(DetallesContactoFotoCeldas.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorCodigo() As DataTable
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            ' Reads the Id property rather than an argument, so Id must be set first.
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy(DetallesContactoFotoCeldas.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Sub Cargar(ByVal Id As Integer)
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            ' Fills all nine fields from storage, including Id and Consecutivo, which Modificar
            ' leaves untouched.
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _NumeroLote = .NumeroLote
            _Nombre = .Nombre
            _Hora = .Hora
            _A = .A
            _B = .B
            _C = .C
        End With
    End Sub

    Public Sub Eliminar()
        Dim Id As String
        Dim t As New Transacciones
        ' Each queued Id gets its own DAL object. The code loads the rows matching that Id, marks
        ' them deleted and saves them before moving on to the next Id.
        For Each Id In _DetallesEliminados
            Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
            With DetallesContactoFotoCeldas
                .Where.Id.Value = Id
                .Query.AddOrderBy(.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' The queue is emptied only after the whole loop ends. If a Save throws, this line is
        ' skipped and every Id stays queued, including those already deleted.
        _DetallesEliminados.Clear()
    End Sub

    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim DetallesContactoFotoCeldas As New CapaDatos.DetallesContactoFotoCeldasDAL
        With DetallesContactoFotoCeldas
            .Where.Consecutivo.Value = Consecutivo
            ' Uses exact equality, not LIKE. For example, Consecutivo 7 returns only rows whose
            ' Consecutivo is 7, not 17 or 70, ordered by Id.
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function
End Class
