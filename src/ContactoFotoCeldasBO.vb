''' <summary>
''' Holds one record keyed by Consecutivo, with Fecha, Reviso, Aprobo and UnidadesTroqueladas, and
''' persists it through CapaDatos.ContactoFotoCeldasDAL. Each method works on its own new DAL
''' object, so the five fields are the only shared state. Cargar fills them, and Insertar and
''' Modificar copy them into a row and save it. Rows in DetallesContactoFotoCeldasBO carry a
''' Consecutivo too, and its CargarDetalles selects them by equality on that number. For that
''' reason, the key that Insertar returns is what links details to this record.
''' </summary>
Public Class ContactoFotoCeldasBO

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

    Private _Reviso As String
    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal Value As String)
            _Reviso = Value
        End Set
    End Property

    Private _Aprobo As String
    Public Property Aprobo() As String
        Get
            Return _Aprobo
        End Get
        Set(ByVal Value As String)
            _Aprobo = Value
        End Set
    End Property

    Private _UnidadesTroqueladas As Decimal
    Public Property UnidadesTroqueladas() As Decimal
        Get
            Return _UnidadesTroqueladas
        End Get
        Set(ByVal Value As Decimal)
            _UnidadesTroqueladas = Value
        End Set
    End Property

    ''' <summary>
    ''' Every field, Consecutivo included, is copied into a new row before Save.
    ''' </summary>
    Public Function Insertar() As Integer
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .UnidadesTroqueladas = _UnidadesTroqueladas
            .Save()
            ' Returns the Consecutivo that the data object holds after Save. A caller can then
            ' give that number to detail rows and later to CargarDetalles.
            Return .Consecutivo
        End With
    End Function

    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            ' The argument picks the row, and the Consecutivo field is not used. The key stays as
            ' stored, while the other four fields replace the saved values.
            .LoadByPrimaryKey(Consecutivo)
            .Fecha = _Fecha
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .UnidadesTroqueladas = _UnidadesTroqueladas
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            ' The loaded row is flagged for deletion, and Save commits the removal.
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            .LoadByPrimaryKey(Consecutivo)
        End With
        ' Returns True when loading by key returned at least one row.
        If ContactoFotoCeldas.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Function ListarTodos() As DataTable
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            ' Returns all rows in ascending order of Consecutivo as a new DataTable built from the
            ' default view.
            .Query.AddOrderBy(ContactoFotoCeldas.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            ' Filters on the given number and sorts the result ascending by Consecutivo.
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy(ContactoFotoCeldas.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim ContactoFotoCeldas As New CapaDatos.ContactoFotoCeldasDAL
        With ContactoFotoCeldas
            .LoadByPrimaryKey(Consecutivo)
            ' All five fields, Consecutivo among them, are overwritten with the stored values. A
            ' later Modificar with the same key therefore writes them back unchanged unless they
            ' are edited in between.
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Reviso = .Reviso
            _Aprobo = .Aprobo
            _UnidadesTroqueladas = .UnidadesTroqueladas
        End With
    End Sub

End Class
