''' <summary>
''' The TBLCLIENTES table.
''' </summary>
Public Class TBLCLIENTES
    Inherits SqlClientEntity

    ''' <summary>
    ''' Each instance targets the table TBLCLIENTES with Nit as its only key column. The second
    ''' argument is Nothing here, while TBLCONTROL passes its key column name in the same place.
    ''' </summary>
    Public Sub New()
        ' The key array decides what LoadByKeys expects: one value, for Nit. That is why
        ' LoadByPrimaryKey below passes exactly one argument.
        MyBase.New("TBLCLIENTES", Nothing, New String() {"Nit"})
        ' Every instance takes its connection string from Conectar.Conexion while it is being
        ' built, after the base constructor has returned. Nothing else in this class sets it.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The filter set is created with the instance and handed to Track. The base class therefore
    ''' receives the same WhereColumns object that callers reach through this property. The property
    ''' is ReadOnly, so callers can use its parameters but cannot replace the object.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Filters exist for only three columns: Nit, RazonSocial and TELEFONOS. Any other column of
    ''' this table has no filter parameter here.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Add receives the column name as the string spells it. The filter works on that string,
        ''' not on the property name.
        ''' </summary>
        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
        Public ReadOnly Property RazonSocial As WhereParameter = Add("RazonSocial")
        ''' <summary>
        ''' The filter is built on the string "TELEFONOS". The column property below reads
        ''' "Telefonos", and "TELEFONOS2" is a separate column.
        ''' </summary>
        Public ReadOnly Property TELEFONOS As WhereParameter = Add("TELEFONOS")
    End Class

    ''' <summary>
    ''' The single Nit value goes to LoadByKeys, matching the one-column key set in the constructor.
    ''' The Boolean comes straight back from LoadByKeys.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Nit As String) As Boolean
        Return LoadByKeys(Nit)
    End Function

    ''' <summary>
    ''' This flag is Boolean. The flags AutoRetenedor, Contado, GranContribuyente, RetenedorFuente
    ''' and Simplificado are Integer instead, so those are read and written as numbers.
    ''' </summary>
    Public Property Activo() As Boolean
        Get
            ' The string passed to GetColumn chooses the column. It, not the property name,
            ' decides what is read, and the same holds for every property below.
            Return GetColumn("Activo")
        End Get
        Set(ByVal Value As Boolean)
            ' The value is written under the same column string the getter reads, so a write here
            ' is what the getter returns next.
            SetColumn("Activo", Value)
        End Set
    End Property

    Public Property Apellido1() As String
        Get
            Return GetColumn("Apellido1")
        End Get
        Set(ByVal Value As String)
            SetColumn("Apellido1", Value)
        End Set
    End Property

    Public Property Apellido2() As String
        Get
            Return GetColumn("Apellido2")
        End Get
        Set(ByVal Value As String)
            SetColumn("Apellido2", Value)
        End Set
    End Property

    ''' <summary>
    ''' This flag is Integer rather than Boolean, unlike Activo and RetenedorIca. Callers compare it
    ''' with numbers, not True or False.
    ''' </summary>
    Public Property AutoRetenedor() As Integer
        Get
            Return GetColumn("AutoRetenedor")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("AutoRetenedor", Value)
        End Set
    End Property

    Public Property Categoria() As String
        Get
            Return GetColumn("Categoria")
        End Get
        Set(ByVal Value As String)
            SetColumn("Categoria", Value)
        End Set
    End Property

    Public Property Ciudad() As String
        Get
            Return GetColumn("Ciudad")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ciudad", Value)
        End Set
    End Property

    Public Property CiudadEntrega() As String
        Get
            Return GetColumn("CiudadEntrega")
        End Get
        Set(ByVal Value As String)
            SetColumn("CiudadEntrega", Value)
        End Set
    End Property

    Public Property Clasificacion() As String
        Get
            Return GetColumn("Clasificacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Clasificacion", Value)
        End Set
    End Property

    Public Property CodMediosMagneticos() As String
        Get
            Return GetColumn("CodMediosMagneticos")
        End Get
        Set(ByVal Value As String)
            SetColumn("CodMediosMagneticos", Value)
        End Set
    End Property

    Public Property CodigoCiudad() As String
        Get
            Return GetColumn("CodigoCiudad")
        End Get
        Set(ByVal Value As String)
            SetColumn("CodigoCiudad", Value)
        End Set
    End Property

    Public Property Contacto() As String
        Get
            Return GetColumn("Contacto")
        End Get
        Set(ByVal Value As String)
            SetColumn("Contacto", Value)
        End Set
    End Property

    Public Property Contado() As Integer
        Get
            Return GetColumn("Contado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Contado", Value)
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return GetColumn("CuentaContable")
        End Get
        Set(ByVal Value As String)
            SetColumn("CuentaContable", Value)
        End Set
    End Property

    ''' <summary>
    ''' Declared as String, so this amount is read and written as text. Descuento and PrecioVenta,
    ''' by contrast, are Decimal.
    ''' </summary>
    Public Property CupoAsignado() As String
        Get
            Return GetColumn("CupoAsignado")
        End Get
        Set(ByVal Value As String)
            SetColumn("CupoAsignado", Value)
        End Set
    End Property

    Public Property Departamento() As String
        Get
            Return GetColumn("Departamento")
        End Get
        Set(ByVal Value As String)
            SetColumn("Departamento", Value)
        End Set
    End Property

    ''' <summary>
    ''' Decimal keeps the fractional digits exactly as written, with no binary rounding.
    ''' </summary>
    Public Property Descuento() As Decimal
        Get
            Return GetColumn("Descuento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Descuento", Value)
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

    Public Property DireccionEntrega() As String
        Get
            Return GetColumn("DireccionEntrega")
        End Get
        Set(ByVal Value As String)
            SetColumn("DireccionEntrega", Value)
        End Set
    End Property

    Public Property Dv() As String
        Get
            Return GetColumn("Dv")
        End Get
        Set(ByVal Value As String)
            SetColumn("Dv", Value)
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

    Public Property Fax() As String
        Get
            Return GetColumn("Fax")
        End Get
        Set(ByVal Value As String)
            SetColumn("Fax", Value)
        End Set
    End Property

    ''' <summary>
    ''' FechaCreacion and FechaNacimiento are Date values. Date is a value type in Visual Basic, so
    ''' the property itself can never hold Nothing.
    ''' </summary>
    Public Property FechaCreacion() As Date
        Get
            Return GetColumn("FechaCreacion")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FechaCreacion", Value)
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

    Public Property GranContribuyente() As Integer
        Get
            Return GetColumn("GranContribuyente")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("GranContribuyente", Value)
        End Set
    End Property

    Public Property Localizacion() As String
        Get
            Return GetColumn("Localizacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Localizacion", Value)
        End Set
    End Property

    ''' <summary>
    ''' This is the only key column. LoadByPrimaryKey looks rows up by this value.
    ''' </summary>
    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    Public Property Nombre1() As String
        Get
            Return GetColumn("Nombre1")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre1", Value)
        End Set
    End Property

    Public Property Nombre2() As String
        Get
            Return GetColumn("Nombre2")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre2", Value)
        End Set
    End Property

    Public Property NombreCiudad() As String
        Get
            Return GetColumn("NombreCiudad")
        End Get
        Set(ByVal Value As String)
            SetColumn("NombreCiudad", Value)
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return GetColumn("Observaciones")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observaciones", Value)
        End Set
    End Property

    Public Property Pais() As String
        Get
            Return GetColumn("Pais")
        End Get
        Set(ByVal Value As String)
            SetColumn("Pais", Value)
        End Set
    End Property

    Public Property Persona() As String
        Get
            Return GetColumn("Persona")
        End Get
        Set(ByVal Value As String)
            SetColumn("Persona", Value)
        End Set
    End Property

    Public Property PlazoCredito() As Integer
        Get
            Return GetColumn("PlazoCredito")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("PlazoCredito", Value)
        End Set
    End Property

    Public Property PrecioVenta() As Decimal
        Get
            Return GetColumn("PrecioVenta")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PrecioVenta", Value)
        End Set
    End Property

    Public Property RazonSocial() As String
        Get
            Return GetColumn("RazonSocial")
        End Get
        Set(ByVal Value As String)
            SetColumn("RazonSocial", Value)
        End Set
    End Property

    Public Property RegimenComun() As String
        Get
            Return GetColumn("RegimenComun")
        End Get
        Set(ByVal Value As String)
            SetColumn("RegimenComun", Value)
        End Set
    End Property

    Public Property RegimenSimplificado() As String
        Get
            Return GetColumn("RegimenSimplificado")
        End Get
        Set(ByVal Value As String)
            SetColumn("RegimenSimplificado", Value)
        End Set
    End Property

    Public Property RetenedorFuente() As Integer
        Get
            Return GetColumn("RetenedorFuente")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("RetenedorFuente", Value)
        End Set
    End Property

    ''' <summary>
    ''' This flag is Boolean like Activo, although RetenedorFuente just above is Integer.
    ''' </summary>
    Public Property RetenedorIca() As Boolean
        Get
            Return GetColumn("RetenedorIca")
        End Get
        Set(ByVal Value As Boolean)
            SetColumn("RetenedorIca", Value)
        End Set
    End Property

    Public Property Sector() As String
        Get
            Return GetColumn("Sector")
        End Get
        Set(ByVal Value As String)
            SetColumn("Sector", Value)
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

    Public Property Simplificado() As Integer
        Get
            Return GetColumn("Simplificado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Simplificado", Value)
        End Set
    End Property

    ''' <summary>
    ''' This property maps TELEFONOS2 and passes values through unchanged, empty text included.
    ''' s_TELEFONOS2 at the end reads and writes the same column, so a write through either one
    ''' replaces what the other returns.
    ''' </summary>
    Public Property TELEFONOS2() As String
        Get
            Return GetColumn("TELEFONOS2")
        End Get
        Set(ByVal Value As String)
            SetColumn("TELEFONOS2", Value)
        End Set
    End Property

    ''' <summary>
    ''' This property maps the column string "Telefonos". The Where filter uses "TELEFONOS", and
    ''' TELEFONOS2 is a different column.
    ''' </summary>
    Public Property Telefonos() As String
        Get
            Return GetColumn("Telefonos")
        End Get
        Set(ByVal Value As String)
            SetColumn("Telefonos", Value)
        End Set
    End Property

    Public Property TipoCliente() As String
        Get
            Return GetColumn("TipoCliente")
        End Get
        Set(ByVal Value As String)
            SetColumn("TipoCliente", Value)
        End Set
    End Property

    Public Property TipoDocumento() As Integer
        Get
            Return GetColumn("TipoDocumento")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TipoDocumento", Value)
        End Set
    End Property

    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
        End Set
    End Property

    Public Property Zona() As String
        Get
            Return GetColumn("Zona")
        End Get
        Set(ByVal Value As String)
            SetColumn("Zona", Value)
        End Set
    End Property

    ''' <summary>
    ''' A second accessor over the TELEFONOS2 column. It converts on read and stores empty input as
    ''' Nothing.
    ''' </summary>
    Public Property s_TELEFONOS2() As String
        Get
            ' CStr converts whatever is stored to a String when it is read.
            Return CStr(GetColumn("TELEFONOS2"))
        End Get
        Set(ByVal Value As String)
            ' In Visual Basic, comparing a String with "" is True for both "" and Nothing, so
            ' either input stores Nothing. For example, setting "" clears the column, while
            ' setting "555" stores "555".
            SetColumn("TELEFONOS2", If(Value = "", Nothing, Value))
        End Set
    End Property

End Class
