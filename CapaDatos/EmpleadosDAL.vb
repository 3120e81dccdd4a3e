''' <summary>
''' The Empleados table.
''' </summary>
Public Class EmpleadosDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Nothing is passed as the identity column, so no identity column name reaches the base,
        ' and the key is Cedula, a String, which is why LoadByPrimaryKey takes a String.
        MyBase.New("Empleados", Nothing, New String() {"Cedula"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Built and handed to Track during construction, before the connection string is assigned
    ''' below.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Cedula and Nombre are the filterable columns, registered in that order.
        ''' </summary>
        Public ReadOnly Property Cedula As WhereParameter = Add("Cedula")
        Public ReadOnly Property Nombre As WhereParameter = Add("Nombre")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Cedula and Nombre have named constants, while the other column names appear only as
        ''' literals in the properties.
        ''' </summary>
        Public Const Cedula As String = "Cedula"
        Public Const Nombre As String = "Nombre"
    End Class

    Public Function LoadByPrimaryKey(ByVal Cedula As String) As Boolean
        ' Cedula is passed as text, so the key value goes to LoadByKeys as given, with no numeric
        ' conversion here.
        Return LoadByKeys(Cedula)
    End Function

    Public Property Cargo() As String
        Get
            Return GetColumn("Cargo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cargo", Value)
        End Set
    End Property

    ''' <summary>
    ''' Cedula is both the key column named in New and an ordinary read-write property here, and
    ''' nothing in this property guards changes to it.
    ''' </summary>
    Public Property Cedula() As String
        Get
            Return GetColumn("Cedula")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cedula", Value)
        End Set
    End Property

    ''' <summary>
    ''' Celular and Telefonos are both Strings, so phone numbers keep leading zeros and separators
    ''' as set.
    ''' </summary>
    Public Property Celular() As String
        Get
            Return GetColumn("Celular")
        End Get
        Set(ByVal Value As String)
            SetColumn("Celular", Value)
        End Set
    End Property

    Public Property Direccion() As String
        Get
            Return GetColumn("Direccion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Direccion", Value)
        End Set
    End Property

    Public Property Email() As String
        Get
            Return GetColumn("Email")
        End Get
        Set(ByVal Value As String)
            SetColumn("Email", Value)
        End Set
    End Property

    ''' <summary>
    ''' FechaIngreso and FechaNacimiento are Date columns, so an age or length of service has to be
    ''' computed by callers from these values.
    ''' </summary>
    Public Property FechaIngreso() As Date
        Get
            Return GetColumn("FechaIngreso")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaIngreso", Value)
        End Set
    End Property

    Public Property FechaNacimiento() As Date
        Get
            Return GetColumn("FechaNacimiento")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaNacimiento", Value)
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return GetColumn("Nombre")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre", Value)
        End Set
    End Property

    Public Property Sexo() As String
        Get
            Return GetColumn("Sexo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Sexo", Value)
        End Set
    End Property

    Public Property Telefonos() As String
        Get
            Return GetColumn("Telefonos")
        End Get
        Set(ByVal Value As String)
            SetColumn("Telefonos", Value)
        End Set
    End Property

End Class
