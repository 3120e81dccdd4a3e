Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Business object for one purchase order line, identified by Id. Besides single-row
''' operations, it keeps a queue of Ids to delete together.
''' </summary>
Public Class DetallesOrdenesComprasBO

#Region "Propiedades"

    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Private _Consecutivo As Integer
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property

    Private _Temperatura As Decimal
    Public Property Temperatura() As Decimal
        Get
            Return _Temperatura
        End Get
        Set(ByVal value As Decimal)
            _Temperatura = value
        End Set
    End Property

    Private _BaseFotoCelda As String
    Public Property BaseFotoCelda() As String
        Get
            Return _BaseFotoCelda
        End Get
        Set(ByVal value As String)
            _BaseFotoCelda = value
        End Set
    End Property

    Private _X As Integer
    Public Property X() As Integer
        Get
            Return _X
        End Get
        Set(ByVal value As Integer)
            _X = value
        End Set
    End Property

    Private _Cantidad As Decimal
    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property

    ''' <summary>
    ''' Total is stored as given. Nothing here computes it from Cantidad or any other property.
    ''' </summary>
    Private _Total As Decimal
    Public Property Total() As Decimal
        Get
            Return _Total
        End Get
        Set(ByVal value As Decimal)
            _Total = value
        End Set
    End Property

    Private _Observacion As String
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Private _IdEnsamblado As String


    ''' <summary>
    ''' Ids queued for deletion. Nothing is removed from the database until Eliminar runs.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            ' This returns the same Collection instance, so changes made through it decide
            ' what Eliminar deletes.
            Return _DetallesEliminados
        End Get
    End Property

#End Region

#Region "Metodos"


    ''' <summary>
    ''' This only queues the Id. A repeated Id is queued again.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub


    ''' <summary>
    ''' Insertar me agrega un nuevo DetallesOrdenesCompras con los datos
    ''' establecidos en las propiedades de la clase
    ''' </summary>
    ''' <remarks>Este método accedo a la clase DetallesOrdenesComprasDAL
    ''' para insertar un nuevo DetallesOrdenesCompras con 
    ''' los datos que tiene la clase</remarks>
    Public Sub Insertar()
        ' All columns but Id come from the properties. Unset Decimal and Integer values
        ' are written as 0 and unset String values as Nothing.
        Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

        With DetallesOrdenesCompras
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Temperatura = _Temperatura
            .BaseFotoCelda = _BaseFotoCelda
            .X = _X
            .Cantidad = _Cantidad
            .Total = _Total
            .Observacion = _Observacion
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Modificar me modifica los datos del DetallesOrdenesCompras que contiene
    ''' el parametro Id con los datos del las propiedades de la clase
    ''' </summary>
    ''' <param name="Id">Id del detalle a modificar</param>
    ''' <remarks>Este metodo accede a la clase DetallesOrdenesComprasDAL para
    ''' modificar los datos del DetallesOrdenesCompras 
    ''' que corresponda al parametro </remarks>
    Public Sub Modificar(ByVal Id As Integer)
        Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

        With DetallesOrdenesCompras
            ' The parameter only finds the row. The Id property is what gets written, so the
            ' two must match to keep the row's key.
            .LoadByPrimaryKey(Id)
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Temperatura = _Temperatura
            .BaseFotoCelda = _BaseFotoCelda
            .X = _X
            .Cantidad = _Cantidad
            .Total = _Total
            .Observacion = _Observacion
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Eliminar me elimina los DetallesOrdenesCompras cuyos Id
    ''' estan en la coleccion DetallesEliminados y luego la vacia
    ''' </summary>
    ''' <remarks>Este metodo accede a la clase DetallesOrdenesComprasDAL para 
    ''' eliminar cada DetallesOrdenesCompras</remarks>
    Public Sub Eliminar()
        Dim Id As String
        Dim Trans As New Transacciones
        ' An empty queue skips the loop and leaves only the Clear.
        For Each Id In _DetallesEliminados
            Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

            With DetallesOrdenesCompras
                .Where.Id.Value = Id
                .Query.AddOrderBy(DetallesOrdenesCompras.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()

                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Clear is reached only if every Save above succeeded. After a failure the queue still
        ' holds every Id, even those already deleted.
        _DetallesEliminados.Clear()

    End Sub
    ''' <summary>
    ''' ValidarExistencia es una funcion booleana que me retorna
    ''' true si hay un DetallesOrdenesCompras con el Id que recibe o false en caso de que no exista
    ''' </summary>
    ''' <param name="Id">Id del detalle a buscar</param>
    ''' <remarks>Este metodo accede a la clase DetallesOrdenesComprasDAL y se utiliza
    ''' para validar la existencia de un DetallesOrdenesCompras
    ''' con el codigo que recibe de parámetro</remarks>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

        With DetallesOrdenesCompras
            ' The load is the same one Modificar and Cargar use, so True means they will find
            ' the row.
            .LoadByPrimaryKey(Id)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function
    ''' <summary>
    ''' ListarTodos me retorna todos los DetallesOrdenesCompras
    ''' ordenados segun Id
    ''' </summary>
    ''' <returns>Un objeto DataTable con los registros que obtengo</returns>
    ''' <remarks>Este método accede a la clase DetallesOrdenesComprasDAL para listar todos que
    ''' los DetallesOrdenesCompras ordenados por Id</remarks>
    Public Function ListarTodos() As DataTable
        Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

        With DetallesOrdenesCompras
            .Query.AddOrderBy(DetallesOrdenesCompras.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' ToTable returns a new DataTable that outlives the local DAL object.
            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' ListarPorCodigo me retorna los DetallesOrdenesCompras
    ''' cuyo Id contiene el Id de la clase
    ''' </summary>
    ''' <returns>un objeto datatable con los registros obtenidos</returns>
    ''' <remarks>Este método accede a la clase DetallesOrdenesComprasDAL y se utiliza
    ''' para traer los DetallesOrdenesCompras 
    ''' que cumplen con la condicion y ademas me los ordena por Id</remarks>
    Public Function ListarPorCodigo() As DataTable
        Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

        With DetallesOrdenesCompras
            ' This uses the Id property of this instance, so set it first. It is a contains
            ' match: Id 7 gives "%7%", which matches 7, 17, 70 and 170. An unset Id gives
            ' "%0%", matching Ids with a zero digit such as 10 or 105. This differs from the
            ' prefix match in the survey detail class.
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = WhereParameter.Operand.Like_

            .Query.AddOrderBy(DetallesOrdenesCompras.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' Cargar hace que la clase se cargue con los datos de un 
    ''' DetallesOrdenesCompras que se especifica en el parámetro Id
    ''' </summary>
    ''' <param name="Id">Id del detalle a cargar</param>
    ''' <remarks>Este método accede a la clase DetallesOrdenesComprasDAL y hace que la clase
    ''' se cargue con los datos de un DetallesOrdenesCompras con el parámetro que recibe</remarks>
    Public Sub Cargar(ByVal Id As Integer)
        Dim DetallesOrdenesCompras As New DetallesOrdenesComprasDAL()

        With DetallesOrdenesCompras
            ' Every property is replaced from the row. The deletion queue is left as it was.
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Temperatura = .Temperatura
            _BaseFotoCelda = .BaseFotoCelda
            _X = .X
            _Cantidad = .Cantidad
            _Total = .Total
            _Observacion = .Observacion
        End With
    End Sub

#End Region

End Class
