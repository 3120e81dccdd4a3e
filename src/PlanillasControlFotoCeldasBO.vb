''' <summary>
''' Keeps one row's fields in memory, keyed by Consecutivo, and exchanges them with the store
''' through CapaDatos.PlanillasControlFotoCeldasDAL. Every method makes its own DAL object, so only
''' the five fields carry over between calls. Insertar never assigns Consecutivo and returns the
''' value the row holds after saving, while Modificar, Eliminar, ValidarExistencia and Cargar all
''' look rows up by that key. The detail classes carry a Consecutivo column of the same name, and
''' their CargarDetalles filters on it.
''' </summary>
Public Class PlanillasControlFotoCeldasBO

#Region "PROPIEDADES"
    Private _Consecutivo As Integer
    Private _Fecha As Date
    Private _QuienEntrega As String
    Private _Reviso As String
    Private _Aprobo As String
#End Region

    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal Value As Integer)
            _Consecutivo = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _fecha = Value
        End Set
    End Property

    Public Property QuienEntrega() As String
        Get
            Return _QuienEntrega
        End Get
        Set(ByVal Value As String)
            _QuienEntrega = Value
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

    ''' <summary>
    ''' Consecutivo is never set before Save, so the returned number is whatever the saved row holds
    ''' afterwards. Callers need that return value, because the _Consecutivo field is left
    ''' unchanged.
    ''' </summary>
    Public Function Insertar() As Integer
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL

        With _PlanillasControlFotoCeldasDAL
            .AddNew()
            .Fecha = _Fecha
            .QuienEntrega = _QuienEntrega
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' The row is picked by the argument. The four data columns are overwritten, and the key stays
    ''' as stored.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL

        With _PlanillasControlFotoCeldasDAL
            .LoadByPrimaryKey(Consecutivo)
            .Fecha = _Fecha
            .QuienEntrega = _QuienEntrega
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes only this row; nothing here touches any rows in the detail classes that share the
    ''' same Consecutivo.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL
        With _PlanillasControlFotoCeldasDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the key load found a row. The fields stay as they were.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL

        _PlanillasControlFotoCeldasDAL.LoadByPrimaryKey(Consecutivo)

        If _PlanillasControlFotoCeldasDAL.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL
        With _PlanillasControlFotoCeldasDAL
            ' All rows in ascending Consecutivo order, copied into a detached DataTable.
            .Query.AddOrderBy(CapaDatos.PlanillasControlFotoCeldasDAL.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL
        With _PlanillasControlFotoCeldasDAL
            ' The number becomes text inside wildcards. For Consecutivo = 3 the value is "%3%",
            ' matched with Like, so this is a pattern search and not an exact key lookup.
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo.ToString)
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.PlanillasControlFotoCeldasDAL.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies the five columns, key included, from the row with this key into the fields.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim _PlanillasControlFotoCeldasDAL As New CapaDatos.PlanillasControlFotoCeldasDAL
        With _PlanillasControlFotoCeldasDAL
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _QuienEntrega = .QuienEntrega
            _Reviso = .Reviso
            _Aprobo = .Aprobo
        End With
    End Sub

End Class
