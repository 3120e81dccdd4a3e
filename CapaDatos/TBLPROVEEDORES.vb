''' <summary>
''' The TBLPROVEEDORES table.
''' </summary>
Public Class TBLPROVEEDORES
    Inherits SqlClientEntity

    Public Sub New()
        ' NIT, a text column, is the single key, and the second base argument is Nothing.
        MyBase.New("TBLPROVEEDORES", Nothing, New String() {"NIT"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Each supplier object gets its own WhereColumns when constructed, registered through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Suppliers can be filtered only by NIT and RAZONSOCIAL through Where. Every other column
        ''' needs another query path.
        ''' </summary>
        Public ReadOnly Property NIT As WhereParameter = Add("NIT")
        Public ReadOnly Property RAZONSOCIAL As WhereParameter = Add("RAZONSOCIAL")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' The constants are mixed case ("Nit", "RazonSocial"), while the properties and Where use
        ''' upper case.
        ''' </summary>
        Public Const Nit As String = "Nit"
        Public Const RazonSocial As String = "RazonSocial"
    End Class

    Public Function LoadByPrimaryKey(ByVal NIT As String) As Boolean
        ' The NIT text goes to LoadByKeys as the value of the one key column.
        Return LoadByKeys(NIT)
    End Function

    ''' <summary>
    ''' APELLIDO1, APELLIDO2, NOMBRE1 and NOMBRE2 are separate columns. No property here joins them
    ''' or fills RAZONSOCIAL from them.
    ''' </summary>
    Public Property APELLIDO1() As String
        Get
            Return GetColumn("APELLIDO1")
        End Get
        Set(ByVal Value As String)
            SetColumn("APELLIDO1", Value)
        End Set
    End Property

    Public Property APELLIDO2() As String
        Get
            Return GetColumn("APELLIDO2")
        End Get
        Set(ByVal Value As String)
            SetColumn("APELLIDO2", Value)
        End Set
    End Property

    ''' <summary>
    ''' AUTORETENEDOR, GRANCONTRIBUYENTE, RETENEDORFUENTE and SIMPLIFICADO are Integer columns. The
    ''' setters store any Integer, with no check that it is 0 or 1.
    ''' </summary>
    Public Property AUTORETENEDOR() As Integer
        Get
            Return GetColumn("AUTORETENEDOR")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("AUTORETENEDOR", Value)
        End Set
    End Property

    ''' <summary>
    ''' CALIFICACION, DESCUENTO and PRONTOPAGO are Decimal columns that are stored as given, with no
    ''' range check.
    ''' </summary>
    Public Property CALIFICACION() As Decimal
        Get
            Return GetColumn("CALIFICACION")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("CALIFICACION", Value)
        End Set
    End Property

    Public Property CATEGORIA() As String
        Get
            Return GetColumn("CATEGORIA")
        End Get
        Set(ByVal Value As String)
            SetColumn("CATEGORIA", Value)
        End Set
    End Property

    ''' <summary>
    ''' CIUDAD, CODIGOCIUDAD and NOMBRECIUDAD are three independent columns. Changing one does not
    ''' change the others, so a caller must keep them in step.
    ''' </summary>
    Public Property CIUDAD() As String
        Get
            Return GetColumn("CIUDAD")
        End Get
        Set(ByVal Value As String)
            SetColumn("CIUDAD", Value)
        End Set
    End Property

    Public Property CLASIFICACION() As String
        Get
            Return GetColumn("CLASIFICACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLASIFICACION", Value)
        End Set
    End Property

    Public Property CODIGOCIUDAD() As String
        Get
            Return GetColumn("CODIGOCIUDAD")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGOCIUDAD", Value)
        End Set
    End Property

    Public Property CODMEDIOSMAGNETICOS() As String
        Get
            Return GetColumn("CODMEDIOSMAGNETICOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODMEDIOSMAGNETICOS", Value)
        End Set
    End Property

    Public Property COMENTARIOS() As String
        Get
            Return GetColumn("COMENTARIOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("COMENTARIOS", Value)
        End Set
    End Property

    Public Property CONTACTO() As String
        Get
            Return GetColumn("CONTACTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CONTACTO", Value)
        End Set
    End Property

    Public Property CUENTACONTABLE() As String
        Get
            Return GetColumn("CUENTACONTABLE")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTACONTABLE", Value)
        End Set
    End Property

    Public Property DEPARTAMENTO() As String
        Get
            Return GetColumn("DEPARTAMENTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("DEPARTAMENTO", Value)
        End Set
    End Property

    Public Property DESCUENTO() As Decimal
        Get
            Return GetColumn("DESCUENTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DESCUENTO", Value)
        End Set
    End Property

    Public Property DIRECCION() As String
        Get
            Return GetColumn("DIRECCION")
        End Get
        Set(ByVal Value As String)
            SetColumn("DIRECCION", Value)
        End Set
    End Property

    Public Property DV() As String
        Get
            Return GetColumn("DV")
        End Get
        Set(ByVal Value As String)
            SetColumn("DV", Value)
        End Set
    End Property

    Public Property EMAIL() As String
        Get
            Return GetColumn("EMAIL")
        End Get
        Set(ByVal Value As String)
            SetColumn("EMAIL", Value)
        End Set
    End Property

    Public Property FAX() As String
        Get
            Return GetColumn("FAX")
        End Get
        Set(ByVal Value As String)
            SetColumn("FAX", Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the value from GetColumn to Date by Visual Basic's implicit conversion.
    ''' </summary>
    Public Property FECHANACIMIENTO() As Date
        Get
            Return GetColumn("FECHANACIMIENTO")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHANACIMIENTO", Value)
        End Set
    End Property

    Public Property GRANCONTRIBUYENTE() As Integer
        Get
            Return GetColumn("GRANCONTRIBUYENTE")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("GRANCONTRIBUYENTE", Value)
        End Set
    End Property

    Public Property LOCALIZACION() As String
        Get
            Return GetColumn("LOCALIZACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("LOCALIZACION", Value)
        End Set
    End Property

    ''' <summary>
    ''' This is the key column from the constructor, and the value LoadByPrimaryKey looks rows up
    ''' by.
    ''' </summary>
    Public Property NIT() As String
        Get
            Return GetColumn("NIT")
        End Get
        Set(ByVal Value As String)
            SetColumn("NIT", Value)
        End Set
    End Property

    Public Property NOMBRE1() As String
        Get
            Return GetColumn("NOMBRE1")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE1", Value)
        End Set
    End Property

    Public Property NOMBRE2() As String
        Get
            Return GetColumn("NOMBRE2")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE2", Value)
        End Set
    End Property

    Public Property NOMBRECIUDAD() As String
        Get
            Return GetColumn("NOMBRECIUDAD")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRECIUDAD", Value)
        End Set
    End Property

    Public Property OTROCONTACTO() As String
        Get
            Return GetColumn("OTROCONTACTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("OTROCONTACTO", Value)
        End Set
    End Property

    Public Property PERSONA() As String
        Get
            Return GetColumn("PERSONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("PERSONA", Value)
        End Set
    End Property

    ''' <summary>
    ''' PLAZOCREDITO is a whole-number Integer column.
    ''' </summary>
    Public Property PLAZOCREDITO() As Integer
        Get
            Return GetColumn("PLAZOCREDITO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("PLAZOCREDITO", Value)
        End Set
    End Property

    Public Property PRONTOPAGO() As Decimal
        Get
            Return GetColumn("PRONTOPAGO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PRONTOPAGO", Value)
        End Set
    End Property

    ''' <summary>
    ''' RAZONSOCIAL is the one non-key column that Where can filter on.
    ''' </summary>
    Public Property RAZONSOCIAL() As String
        Get
            Return GetColumn("RAZONSOCIAL")
        End Get
        Set(ByVal Value As String)
            SetColumn("RAZONSOCIAL", Value)
        End Set
    End Property

    Public Property RETENEDORFUENTE() As Integer
        Get
            Return GetColumn("RETENEDORFUENTE")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("RETENEDORFUENTE", Value)
        End Set
    End Property

    Public Property SECTOR() As String
        Get
            Return GetColumn("SECTOR")
        End Get
        Set(ByVal Value As String)
            SetColumn("SECTOR", Value)
        End Set
    End Property

    Public Property SEXO() As String
        Get
            Return GetColumn("SEXO")
        End Get
        Set(ByVal Value As String)
            SetColumn("SEXO", Value)
        End Set
    End Property

    Public Property SIMPLIFICADO() As Integer
        Get
            Return GetColumn("SIMPLIFICADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("SIMPLIFICADO", Value)
        End Set
    End Property

    Public Property TELEFONOS() As String
        Get
            Return GetColumn("TELEFONOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("TELEFONOS", Value)
        End Set
    End Property

    ''' <summary>
    ''' TIPODOCUMENTO is an Integer, while TIPOPROVEEDOR below is a Decimal. Callers assigning to
    ''' them get different implicit conversions.
    ''' </summary>
    Public Property TIPODOCUMENTO() As Integer
        Get
            Return GetColumn("TIPODOCUMENTO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TIPODOCUMENTO", Value)
        End Set
    End Property

    ''' <summary>
    ''' As a Decimal, TIPOPROVEEDOR accepts fractional values that an Integer column would reject on
    ''' conversion.
    ''' </summary>
    Public Property TIPOPROVEEDOR() As Decimal
        Get
            Return GetColumn("TIPOPROVEEDOR")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TIPOPROVEEDOR", Value)
        End Set
    End Property

    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

End Class
