''' <summary>
''' Holds a purchase-order header of five fields and maps it to CapaDatos.OrdenesComprasDAL,
''' creating a new DAL object for every call. Insertar and Modificar push the fields into a row, and
''' Cargar pulls a row into them. The remaining methods query or delete rows without using the
''' fields.
''' </summary>
Public Class OrdenesComprasBO

#Region " Atributos "
    Private _Consecutivo As Integer
    Private _Fecha As Date
    Private _Cliente As String
    Private _Reviso As String
    Private _Aprobo As String
#End Region

#Region " Propiedades "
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

    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal value As String)
            _Cliente = value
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

#Region " Metodos "
    Public Function Insertar() As Integer
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Cliente = _Cliente
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
            ' Read after Save, so the caller receives the key as the DAL holds it once the row is
            ' stored.
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' Loads by the argument, then also writes _Consecutivo into the loaded row, so the stored key
    ''' takes the field's value. Passing the same number as both argument and field keeps the key
    ''' unchanged.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Cliente = _Cliente
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Marks and saves the deletion in one call; there is no deletion queue as in
    ''' DetallesOrdenProduccionInyeccionBO.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Reports whether LoadByPrimaryKey returned any row; the fields are not filled.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            If Dao.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns all orders sorted by Consecutivo ascending, as a DataTable copy.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .Query.AddOrderBy(Dao.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Takes the key as text and wraps it in % wildcards. With "12" the pattern is %12%, which
    ''' matches keys 12, 112 and 120, so the result may hold several orders.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As String) As DataTable
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(Dao.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Copies the loaded row into all five fields. Callers unsure whether the key exists call
    ''' ValidarExistencia first.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim Dao As New CapaDatos.OrdenesComprasDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Cliente = .Cliente
            _Reviso = .Reviso
            _Aprobo = .Aprobo

        End With
    End Sub
#End Region

End Class
