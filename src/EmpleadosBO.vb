Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Business object for an employee, keyed by the Cedula text. Unlike the detail classes, it
''' deletes one employee at a time by Cedula and has no deletion queue.
''' </summary>
Public Class EmpleadosBO

#Region "Propiedades"

    ''' <summary>
    ''' Cedula is the key every lookup in this class uses. The Empleados.Cedula column is
    ''' Nvarchar(150), so values longer than 150 characters do not fit.
    ''' </summary>
    Private _Cedula As String
    Public Property Cedula() As String
        Get
            Return _Cedula
        End Get
        Set(ByVal value As String)
            _Cedula = value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    ''' <summary>
    ''' FechaIngreso and FechaNacimiento are Date values and are never Nothing. An unset one
    ''' holds the Date default and is written as is. No order between the two dates is checked.
    ''' </summary>
    Private _FechaIngreso As Date
    Public Property FechaIngreso() As Date
        Get
            Return _FechaIngreso
        End Get
        Set(ByVal value As Date)
            _FechaIngreso = value
        End Set
    End Property

    ''' <summary>
    ''' Email, Direccion, Telefonos and Celular are passed through without any format check.
    ''' </summary>
    Private _Email As String
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Private _Direccion As String
    Public Property Direccion() As String
        Get
            Return _Direccion
        End Get
        Set(ByVal value As String)
            _Direccion = value
        End Set
    End Property

    Private _Telefonos As String
    Public Property Telefonos() As String
        Get
            Return _Telefonos
        End Get
        Set(ByVal value As String)
            _Telefonos = value
        End Set
    End Property

    Private _Celular As String
    Public Property Celular() As String
        Get
            Return _Celular
        End Get
        Set(ByVal value As String)
            _Celular = value
        End Set
    End Property

    Private _Cargo As String
    Public Property Cargo() As String
        Get
            Return _Cargo
        End Get
        Set(ByVal value As String)
            _Cargo = value
        End Set
    End Property

    Private _FechaNacimiento As Date
    Public Property FechaNacimiento() As Date
        Get
            Return _FechaNacimiento
        End Get
        Set(ByVal value As Date)
            _FechaNacimiento = value
        End Set
    End Property

    Private _Sexo As String
    Public Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal value As String)
            _Sexo = value
        End Set
    End Property

#End Region

#Region "Metodos"
    ''' <summary>
    ''' Insertar me agrega un nuevo Empleados con los datos
    ''' establecidos en las propiedades de la clase
    ''' </summary>
    ''' <remarks>Este método accedo a la clase EmpleadosDAL
    ''' para insertar un nuevo Empleados con 
    ''' los datos que tiene la clase</remarks>
    Public Sub Insertar()
        ' Cedula is written from the property like every other column. It must be set, because
        ' it is the key later calls use to find this employee.
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            .AddNew()
            .Cedula = _Cedula
            .Nombre = _Nombre
            .FechaIngreso = _FechaIngreso
            .Email = _Email
            .Direccion = _Direccion
            .Telefonos = _Telefonos
            .Celular = _Celular
            .Cargo = _Cargo
            .FechaNacimiento = _FechaNacimiento
            .Sexo = _Sexo
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Modificar me modifica los datos del Empleados que contiene
    ''' el parametro Cedula con los datos del las propiedades de la clase
    ''' </summary>
    ''' <param name="Cedula">Cedula del empleado a modificar</param>
    ''' <remarks>Este metodo accede a la clase EmpleadosDAL para
    ''' modificar los datos del Empleados 
    ''' que corresponda al parametro </remarks>
    Public Sub Modificar(ByVal Cedula As String)
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            ' The parameter locates the row. The Cedula property is then written into it, so
            ' both must hold the same value unless the key is meant to change.
            .LoadByPrimaryKey(Cedula)
            .Cedula = _Cedula
            .Nombre = _Nombre
            .FechaIngreso = _FechaIngreso
            .Email = _Email
            .Direccion = _Direccion
            .Telefonos = _Telefonos
            .Celular = _Celular
            .Cargo = _Cargo
            .FechaNacimiento = _FechaNacimiento
            .Sexo = _Sexo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Eliminar me elimina el Empleados
    ''' segun el parámetro Cedula que recibe
    ''' </summary>
    ''' <param name="Cedula">Cedula del empleado a eliminar</param>
    ''' <remarks>Este metodo accede a la clase EmpleadosDAL para 
    ''' eliminar un Empleados segun 
    ''' el parametro Cedula</remarks>
    Public Sub Eliminar(ByVal Cedula As String)
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            ' Loading, marking and saving happen on one DAL object. The delete reaches the
            ' database only at Save.
            .LoadByPrimaryKey(Cedula)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' ValidarExistencia es una funcion booleana que me retorna
    ''' true si hay un Empleados con el Cedula que recibe o false en caso de que no exista
    ''' </summary>
    ''' <param name="Cedula">Cedula del empleado a buscar</param>
    ''' <remarks>Este metodo accede a la clase EmpleadosDAL y se utiliza
    ''' para validar la existencia de un Empleados
    ''' con el codigo que recibe de parámetro</remarks>
    Public Function ValidarExistencia(ByVal Cedula As String) As Boolean
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            ' This is the same key load used by Modificar, Eliminar and CargarEmpleado, so
            ' True means those calls will find the employee.
            .LoadByPrimaryKey(Cedula)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function
    ''' <summary>
    ''' ListarTodos me retorna todos los Empleados
    ''' ordenados segun Cedula
    ''' </summary>
    ''' <returns>Un objeto DataTable con los registros que obtengo</returns>
    ''' <remarks>Este método accede a la clase EmpleadosDAL para listar todos que
    ''' los Empleados ordenados por Cedula</remarks>
    Public Function ListarTodos() As DataTable
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            .Query.AddOrderBy(Empleados.ColumnNames.Cedula, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' ToTable copies the rows into a new DataTable, independent of the local DAL
            ' object.
            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' ListarPorCodigo me retorna los Empleados cuya Cedula
    ''' contiene el parámetro codigo 
    ''' </summary>
    ''' <param name="Codigo">Texto a buscar en la Cedula</param>
    ''' <returns>un objeto datatable con los registros obtenidos</returns>
    ''' <remarks>Este método accede a la clase EmpleadosDAL y se utiliza
    ''' para traer los Empleados 
    ''' que cumplen con los parámetros que se le mandan y ademas me los ordena por Cedula</remarks>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            ' This is a contains match: Codigo "45" gives "%45%", which matches any Cedula
            ' with 45 anywhere in it. An empty or Nothing Codigo gives "%%", which lists every
            ' employee with a non-null Cedula. A % or _ typed in Codigo acts as a LIKE
            ' wildcard.
            .Where.Cedula.Value = String.Format("%{0}%", Codigo)
            .Where.Cedula.Operator = WhereParameter.Operand.Like_

            .Query.AddOrderBy(Empleados.ColumnNames.Cedula, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' ListarPorNombre me retorna los Empleados cuyo Nombre
    ''' contiene el parámetro Nombre 
    ''' </summary>
    ''' <param name="Nombre">Texto a buscar en el Nombre</param>
    ''' <returns>un objeto datatable con los registros obtenidos</returns>
    ''' <remarks>Este método accede a la clase EmpleadosDAL y se utiliza
    ''' para traer los Empleados 
    ''' que cumplen con los parámetros que se le mandan y ademas me los ordena por Nombre</remarks>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            ' Same contains pattern as ListarPorCodigo, applied to Nombre and sorted by
            ' Nombre. Whether case matters follows the column's collation.
            .Where.Nombre.Value = String.Format("%{0}%", Nombre)
            .Where.Nombre.Operator = WhereParameter.Operand.Like_

            .Query.AddOrderBy(Empleados.ColumnNames.Nombre, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable()
        End With
    End Function
    ''' <summary>
    ''' CargarEmpleado hace que la clase se cargue con los datos de un 
    ''' Empleados que se especifica en el parámetro Cedula
    ''' </summary>
    ''' <param name="Cedula">Cedula del empleado a cargar</param>
    ''' <remarks>Este método accede a la clase EmpleadosDAL y hace que la clase
    ''' se cargue con los datos de un Empleados con el parámetro que recibe</remarks>
    Public Sub CargarEmpleado(ByVal Cedula As String)
        Dim Empleados As New EmpleadosDAL()

        With Empleados
            ' Every property is replaced with the employee's stored values.
            .LoadByPrimaryKey(Cedula)
            _Cedula = .Cedula
            _Nombre = .Nombre
            _FechaIngreso = .FechaIngreso
            _Email = .Email
            _Direccion = .Direccion
            _Telefonos = .Telefonos
            _Celular = .Celular
            _Cargo = .Cargo
            _FechaNacimiento = .FechaNacimiento
            _Sexo = .Sexo
        End With
    End Sub

#End Region

End Class
