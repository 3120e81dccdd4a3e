''' <summary>
''' Holds one record of nine fields keyed by Consecutivo: Fecha, a Codigo, Descripcion, HoraInicio,
''' HoraFin, Orden, OtrasActividades and Empleado. The record moves through
''' CapaDatos.ControlDiarioOperariosDAL. Each method opens its own DAL object, so only the nine
''' fields carry over between calls. Cargar loads them, Insertar and Modificar write every one of
''' them out, and Eliminar and ValidarExistencia act on a key passed in. Listings come back as new
''' DataTables sorted ascending by Consecutivo.
''' </summary>
Public Class ControlDiarioOperariosBO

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

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' HoraInicio and HoraFin are full Date values. Nothing in this class compares them, so they
    ''' are stored exactly as given.
    ''' </summary>
    Private _HoraInicio As Date
    Public Property HoraInicio() As Date
        Get
            Return _HoraInicio
        End Get
        Set(ByVal Value As Date)
            _HoraInicio = Value
        End Set
    End Property

    Private _HoraFin As Date
    Public Property HoraFin() As Date
        Get
            Return _HoraFin
        End Get
        Set(ByVal Value As Date)
            _HoraFin = Value
        End Set
    End Property

    Private _Orden As String
    Public Property Orden() As String
        Get
            Return _Orden
        End Get
        Set(ByVal Value As String)
            _Orden = Value
        End Set
    End Property

    Private _OtrasActividades As String
    Public Property OtrasActividades() As String
        Get
            Return _OtrasActividades
        End Get
        Set(ByVal Value As String)
            _OtrasActividades = Value
        End Set
    End Property

    Private _Empleado As String
    Public Property Empleado() As String
        Get
            Return _Empleado
        End Get
        Set(ByVal Value As String)
            _Empleado = Value
        End Set
    End Property

    ''' <summary>
    ''' The database numbers the new row: the Consecutivo set on this object is not stored.
    ''' </summary>
    Public Sub Insertar()
        ' Every field is copied into the new row, so all of them should be set first. A Date field
        ' that was never assigned goes in as the type's default value.
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Codigo = _Codigo
            .Descripcion = _Descripcion
            .HoraInicio = _HoraInicio
            .HoraFin = _HoraFin
            .Orden = _Orden
            .OtrasActividades = _OtrasActividades
            .Empleado = _Empleado
            .Save()
        End With
    End Sub

    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            ' After the load, all nine fields, Consecutivo included, are written over the row.
            ' Every property must hold the wanted value, usually by calling Cargar with the same
            ' key first and changing only what differs.
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Codigo = _Codigo
            .Descripcion = _Descripcion
            .HoraInicio = _HoraInicio
            .HoraFin = _HoraFin
            .Orden = _Orden
            .OtrasActividades = _OtrasActividades
            .Empleado = _Empleado
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            ' The row is flagged for deletion, and it leaves storage only when Save runs.
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            .LoadByPrimaryKey(Consecutivo)
        End With
        ' Returns True when loading by key brought back any row.
        If ControlDiarioOperarios.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            ' Returns every row in ascending order of Consecutivo, copied into a new DataTable.
            .Query.AddOrderBy(ControlDiarioOperarios.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorCodigo() As DataTable
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            ' Reads the Consecutivo property rather than an argument, so that property has to be
            ' set or loaded before the call.
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy(ControlDiarioOperarios.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim ControlDiarioOperarios As New CapaDatos.ControlDiarioOperariosDAL
        With ControlDiarioOperarios
            ' Copies all nine stored values into the fields. Afterward, the properties mirror the
            ' saved record and can be edited and passed to Modificar.
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Codigo = .Codigo
            _Descripcion = .Descripcion
            _HoraInicio = .HoraInicio
            _HoraFin = .HoraFin
            _Orden = .Orden
            _OtrasActividades = .OtrasActividades
            _Empleado = .Empleado
        End With
    End Sub

End Class
