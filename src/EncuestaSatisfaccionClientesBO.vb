Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Business object for a customer satisfaction survey header, keyed by Consecutivo. The table
''' has no IdEncuestaSatisfaccionClientes column, so Consecutivo is the only identifier handled
''' here.
''' </summary>
Public Class EncuestaSatisfaccionClientesBO

#Region "Propiedades"

    ''' <summary>
    ''' Consecutivo is the primary key used by Modificar, Eliminar, ValidarExistencia and
    ''' Cargar.
    ''' </summary>
    Private _Consecutivo As Integer
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property

    ''' <summary>
    ''' Fecha is a Date and is never Nothing. An unset value holds the Date default and is saved
    ''' as is.
    ''' </summary>
    Private _Fecha As Date
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property

    Private _Cliente As String
    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal value As String)
            _Cliente = value
        End Set
    End Property

    Private _Observaciones As String
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property

    ''' <summary>
    ''' Reviso and Aprobo are plain text. No lookup against any other table is made here.
    ''' </summary>
    Private _Reviso As String
    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal value As String)
            _Reviso = value
        End Set
    End Property

    Private _Aprobo As String
    Public Property Aprobo() As String
        Get
            Return _Aprobo
        End Get
        Set(ByVal value As String)
            _Aprobo = value
        End Set
    End Property


#End Region

#Region "Metodos"

    ''' <summary>
    ''' Insertar me agrega un nuevo EncuestaSatisfaccionClientes con los datos
    ''' establecidos en las propiedades de la clase y retorna el Consecutivo
    ''' del registro insertado
    ''' </summary>
    ''' <remarks>Este método accedo a la clase EncuestaSatisfaccionClientesDAL
    ''' para insertar un nuevo EncuestaSatisfaccionClientes con 
    ''' los datos que tiene la clase</remarks>
    Public Function Insertar() As Integer
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            .AddNew()
            ' Consecutivo is written from the property, like the other columns.
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Cliente = _Cliente
            .Observaciones = _Observaciones
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()

            ' This is read from the DAL row after Save, so the caller gets the value the saved
            ' row holds.
            Return .Consecutivo

        End With

    End Function

    ''' <summary>
    ''' Modificar me modifica los datos del EncuestaSatisfaccionClientes que contiene
    ''' el parametro Consecutivo con los datos del las propiedades de la clase
    ''' </summary>
    ''' <param name="Consecutivo">Consecutivo de la encuesta a modificar</param>
    ''' <remarks>Este metodo accede a la clase EncuestaSatisfaccionClientesDAL para
    ''' modificar los datos del EncuestaSatisfaccionClientes 
    ''' que corresponda al parametro </remarks>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            ' The parameter locates the survey. The Consecutivo property is written back, so
            ' both must match to keep the row's key.
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Cliente = _Cliente
            .Observaciones = _Observaciones
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Eliminar me elimina el EncuestaSatisfaccionClientes
    ''' segun el parámetro Consecutivo que recibe
    ''' </summary>
    ''' <param name="Consecutivo">Consecutivo de la encuesta a eliminar</param>
    ''' <remarks>Este metodo accede a la clase EncuestaSatisfaccionClientesDAL para 
    ''' eliminar un EncuestaSatisfaccionClientes segun 
    ''' el parametro Consecutivo</remarks>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            ' Only the survey header is deleted. No detail rows are touched here.
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' ValidarExistencia es una funcion booleana que me retorna
    ''' true si hay un EncuestaSatisfaccionClientes con el Consecutivo que recibe o false en caso de que no exista
    ''' </summary>
    ''' <param name="Consecutivo">Consecutivo de la encuesta a buscar</param>
    ''' <remarks>Este metodo accede a la clase EncuestaSatisfaccionClientesDAL y se utiliza
    ''' para validar la existencia de un EncuestaSatisfaccionClientes
    ''' con el codigo que recibe de parámetro</remarks>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            ' This is the same key load used by Modificar and Cargar, so True means they will
            ' find the survey.
            .LoadByPrimaryKey(Consecutivo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function
    ''' <summary>
    ''' ListarTodos me retorna todos los EncuestaSatisfaccionClientes
    ''' ordenados segun Consecutivo
    ''' </summary>
    ''' <returns>Un objeto DataTable con los registros que obtengo</returns>
    ''' <remarks>Este método accede a la clase EncuestaSatisfaccionClientesDAL para listar todos que
    ''' los EncuestaSatisfaccionClientes ordenados por Consecutivo</remarks>
    Public Function ListarTodos() As DataTable
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            .Query.AddOrderBy(EncuestaSatisfaccionClientes.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' ToTable returns a new DataTable, independent of the local DAL object.
            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' ListarPorCodigo me retorna los EncuestaSatisfaccionClientes cuyo
    ''' Consecutivo contiene el parámetro Consecutivo 
    ''' </summary>
    ''' <param name="Consecutivo">Texto a buscar en el Consecutivo</param>
    ''' <returns>un objeto datatable con los registros obtenidos</returns>
    ''' <remarks>Este método accede a la clase EncuestaSatisfaccionClientesDAL y se utiliza
    ''' para traer los EncuestaSatisfaccionClientes 
    ''' que cumplen con los parámetros que se le mandan y ademas me los ordena por Consecutivo</remarks>
    Public Function ListarPorCodigo(ByVal Consecutivo As String) As DataTable
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            ' The parameter is text and is used as a contains pattern on Consecutivo: "5"
            ' gives "%5%", matching 5, 15 and 250. An empty value gives "%%", which matches
            ' every survey with a non-null Consecutivo.
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like_

            .Query.AddOrderBy(EncuestaSatisfaccionClientes.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' Cargar hace que la clase se cargue con los datos de un 
    ''' EncuestaSatisfaccionClientes que se especifica en el parámetro Consecutivo
    ''' </summary>
    ''' <param name="Consecutivo">Consecutivo de la encuesta a cargar</param>
    ''' <remarks>Este método accede a la clase EncuestaSatisfaccionClientesDAL y hace que la clase
    ''' se cargue con los datos de un EncuestaSatisfaccionClientes con el parámetro que recibe</remarks>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim EncuestaSatisfaccionClientes As New EncuestaSatisfaccionClientesDAL()

        With EncuestaSatisfaccionClientes
            ' Every property is replaced with the stored survey's values.
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Cliente = .Cliente
            _Observaciones = .Observaciones
            _Reviso = .Reviso
            _Aprobo = .Aprobo
        End With
    End Sub

#End Region

End Class
