Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Business object for one survey detail row: a question text with five integer ratings,
''' identified by Id and carrying a Consecutivo. Besides single-row operations, it keeps a queue
''' of Ids to delete together.
''' </summary>
Public Class DetallesEncuestaSatisfaccionClientesBO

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

    Private _Preguntas As String
    Public Property Preguntas() As String
        Get
            Return _Preguntas
        End Get
        Set(ByVal value As String)
            _Preguntas = value
        End Set
    End Property

    ''' <summary>
    ''' Uno through Cinco are stored and read back unchanged. No range or sum is checked here,
    ''' so any Integer, including a negative one, reaches the data layer.
    ''' </summary>
    Private _Uno As Integer
    Public Property Uno() As Integer
        Get
            Return _Uno
        End Get
        Set(ByVal value As Integer)
            _Uno = value
        End Set
    End Property

    Private _Dos As Integer
    Public Property Dos() As Integer
        Get
            Return _Dos
        End Get
        Set(ByVal value As Integer)
            _Dos = value
        End Set
    End Property

    Private _Tres As Integer
    Public Property Tres() As Integer
        Get
            Return _Tres
        End Get
        Set(ByVal value As Integer)
            _Tres = value
        End Set
    End Property

    Private _Cuatro As Integer
    Public Property Cuatro() As Integer
        Get
            Return _Cuatro
        End Get
        Set(ByVal value As Integer)
            _Cuatro = value
        End Set
    End Property

    Private _Cinco As Integer
    Public Property Cinco() As Integer
        Get
            Return _Cinco
        End Get
        Set(ByVal value As Integer)
            _Cinco = value
        End Set
    End Property

    Private _IdEnsamblado As String


    ''' <summary>
    ''' Ids queued for deletion. Nothing is removed from the database until Eliminar runs.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            ' This returns the same Collection instance, not a copy, so items added or cleared
            ' through it change what Eliminar deletes.
            Return _DetallesEliminados
        End Get
    End Property

#End Region

#Region "Metodos"


    ''' <summary>
    ''' This only queues the Id. Calling it twice with the same Id queues it twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub


    ''' <summary>
    ''' Insertar me agrega un nuevo DetallesEncuestaSatisfaccionClientes con los datos
    ''' establecidos en las propiedades de la clase
    ''' </summary>
    ''' <remarks>Este método accedo a la clase DetallesEncuestaSatisfaccionClientesDAL
    ''' para insertar un nuevo DetallesEncuestaSatisfaccionClientes con 
    ''' los datos que tiene la clase</remarks>
    Public Sub Insertar()
        ' Every column but Id is written from the properties. An Integer property that
        ' was never set is sent as 0 and a String one as Nothing.
        Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

        With DetallesEncuestaSatisfaccionClientes
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Preguntas = _Preguntas
            .Uno = _Uno
            .Dos = _Dos
            .Tres = _Tres
            .Cuatro = _Cuatro
            .Cinco = _Cinco
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Modificar me modifica los datos del DetallesEncuestaSatisfaccionClientes que contiene
    ''' el parametro Id con los datos del las propiedades de la clase
    ''' </summary>
    ''' <param name="Id">Id del detalle a modificar</param>
    ''' <remarks>Este metodo accede a la clase DetallesEncuestaSatisfaccionClientesDAL para
    ''' modificar los datos del DetallesEncuestaSatisfaccionClientes 
    ''' que corresponda al parametro </remarks>
    Public Sub Modificar(ByVal Id As Integer)
        Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

        With DetallesEncuestaSatisfaccionClientes
            ' The parameter only locates the row. The Id written back comes from the Id
            ' property, so both must hold the same value to keep the row's key unchanged.
            .LoadByPrimaryKey(Id)
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Preguntas = _Preguntas
            .Uno = _Uno
            .Dos = _Dos
            .Tres = _Tres
            .Cuatro = _Cuatro
            .Cinco = _Cinco
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Eliminar me elimina los DetallesEncuestaSatisfaccionClientes cuyos Id
    ''' estan en la coleccion DetallesEliminados y luego la vacia
    ''' </summary>
    ''' <remarks>Este metodo accede a la clase DetallesEncuestaSatisfaccionClientesDAL para 
    ''' eliminar cada DetallesEncuestaSatisfaccionClientes</remarks>
    Public Sub Eliminar()
        Dim Id As String
        Dim Trans As New Transacciones
        ' With nothing queued the loop is skipped and only the Clear below runs.
        For Each Id In _DetallesEliminados
            Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

            With DetallesEncuestaSatisfaccionClientes
                ' Each queued Id gets its own DAL object and query, so each deletion is saved
                ' separately.
                .Where.Id.Value = Id
                .Query.AddOrderBy(DetallesEncuestaSatisfaccionClientes.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()

                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Clear runs only after every Save in the loop has completed. If one throws, the whole
        ' queue stays in place, including Ids already deleted.
        _DetallesEliminados.Clear()

    End Sub
    ''' <summary>
    ''' ValidarExistencia es una funcion booleana que me retorna
    ''' true si hay un DetallesEncuestaSatisfaccionClientes con el Id que recibe o false en caso de que no exista
    ''' </summary>
    ''' <param name="Id">Id del detalle a buscar</param>
    ''' <remarks>Este metodo accede a la clase DetallesEncuestaSatisfaccionClientesDAL y se utiliza
    ''' para validar la existencia de un DetallesEncuestaSatisfaccionClientes
    ''' con el codigo que recibe de parámetro</remarks>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

        With DetallesEncuestaSatisfaccionClientes
            ' This is the same primary-key load used by Modificar and Cargar, so True means
            ' those calls will find the row.
            .LoadByPrimaryKey(Id)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function
    ''' <summary>
    ''' ListarTodos me retorna todos los DetallesEncuestaSatisfaccionClientes
    ''' ordenados segun Id
    ''' </summary>
    ''' <returns>Un objeto DataTable con los registros que obtengo</returns>
    ''' <remarks>Este método accede a la clase DetallesEncuestaSatisfaccionClientesDAL para listar todos que
    ''' los DetallesEncuestaSatisfaccionClientes ordenados por Id</remarks>
    Public Function ListarTodos() As DataTable
        Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

        With DetallesEncuestaSatisfaccionClientes
            .Query.AddOrderBy(DetallesEncuestaSatisfaccionClientes.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' ToTable copies the view into a new DataTable, so the result does not depend on
            ' the DAL object, which is dropped when the method returns.
            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' ListarPorCodigo me retorna los DetallesEncuestaSatisfaccionClientes
    ''' cuyo Id inicia con el Id de la clase
    ''' </summary>
    ''' <returns>un objeto datatable con los registros obtenidos</returns>
    ''' <remarks>Este método accede a la clase DetallesEncuestaSatisfaccionClientesDAL y se utiliza
    ''' para traer los DetallesEncuestaSatisfaccionClientes 
    ''' que cumplen con la condicion y ademas me los ordena por Id</remarks>
    Public Function ListarPorCodigo() As DataTable
        Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

        With DetallesEncuestaSatisfaccionClientes
            ' This filters on this instance's Id property, not on a parameter, so Id must be
            ' set first. It is a prefix match: Id 12 gives "12%", which matches 12, 120 and
            ' 1205. An unset Id gives "0%".
            .Where.Id.Value = String.Format("{0}%", Id)
            .Where.Id.Operator = WhereParameter.Operand.Like_

            .Query.AddOrderBy(DetallesEncuestaSatisfaccionClientes.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' Cargar hace que la clase se cargue con los datos de un 
    ''' DetallesEncuestaSatisfaccionClientes que se especifica en el parámetro Id
    ''' </summary>
    ''' <param name="Id">Id del detalle a cargar</param>
    ''' <remarks>Este método accede a la clase DetallesEncuestaSatisfaccionClientesDAL y hace que la clase
    ''' se cargue con los datos de un DetallesEncuestaSatisfaccionClientes con el parámetro que recibe</remarks>
    Public Sub Cargar(ByVal Id As Integer)
        Dim DetallesEncuestaSatisfaccionClientes As New DetallesEncuestaSatisfaccionClientesDAL()

        With DetallesEncuestaSatisfaccionClientes
            ' Every property, Id included, is replaced with the row's values.
            ' DetallesEliminados is not touched, so queued Ids survive a load.
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Preguntas = .Preguntas
            _Uno = .Uno
            _Dos = .Dos
            _Tres = .Tres
            _Cuatro = .Cuatro
            _Cinco = .Cinco
        End With
    End Sub

#End Region

End Class
