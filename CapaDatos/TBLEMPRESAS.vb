''' <summary>
''' The TBLEMPRESAS table.
''' </summary>
Public Class TBLEMPRESAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Company rows are keyed by CODIGO_EMP alone, and the second base argument is Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLEMPRESAS", Nothing, New String() {"CODIGO_EMP"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where filters only by CODIGO_EMP and Nombre; Nit, for example, cannot be filtered through
    ''' it.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO_EMP As WhereParameter = Add("CODIGO_EMP")
        Public ReadOnly Property Nombre As WhereParameter = Add("Nombre")
    End Class

    ''' <summary>
    ''' LoadByKeys receives the company code as a String, and its Boolean result is returned
    ''' unchanged.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal CODIGO_EMP As String) As Boolean
        Return LoadByKeys(CODIGO_EMP)
    End Function

    ''' <summary>
    ''' Each property maps one column by its literal name, and the declared type sets what callers
    ''' read and write. Columns such as Autoretenedor, Grancontribuyente and Retieneica are Integer,
    ''' while Motor, Pais and Ubicacion are Decimal.
    ''' </summary>
    Public Property ActividadEconomica() As String
        Get
            Return GetColumn("ActividadEconomica")
        End Get
        Set(ByVal Value As String)
            SetColumn("ActividadEconomica", Value)
        End Set
    End Property

    Public Property Actualizacion_pyg() As Decimal
        Get
            Return GetColumn("Actualizacion_pyg")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Actualizacion_pyg", Value)
        End Set
    End Property

    Public Property Actualizacioncostomercancia() As Integer
        Get
            Return GetColumn("Actualizacioncostomercancia")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Actualizacioncostomercancia", Value)
        End Set
    End Property

    Public Property Actualizar_pos() As Integer
        Get
            Return GetColumn("Actualizar_pos")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Actualizar_pos", Value)
        End Set
    End Property

    Public Property Autoretenedor() As Integer
        Get
            Return GetColumn("Autoretenedor")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Autoretenedor", Value)
        End Set
    End Property

    ''' <summary>
    ''' CODIGO_EMP is both the key column from the constructor's key array and one of the two Where
    ''' parameters.
    ''' </summary>
    Public Property CODIGO_EMP() As String
        Get
            Return GetColumn("CODIGO_EMP")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO_EMP", Value)
        End Set
    End Property

    Public Property Carteraclientesfacturacion() As Integer
        Get
            Return GetColumn("Carteraclientesfacturacion")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Carteraclientesfacturacion", Value)
        End Set
    End Property

    Public Property Cod_departamento() As String
        Get
            Return GetColumn("Cod_departamento")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cod_departamento", Value)
        End Set
    End Property

    Public Property Despachos() As Integer
        Get
            Return GetColumn("Despachos")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Despachos", Value)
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

    ''' <summary>
    ''' Dsn, Loginbd, Passwordbd, Seguridadintegrada and Seguridadpersistente are plain String
    ''' columns. Nothing in this class combines them or feeds them into ConnectionString, which
    ''' comes only from Conectar.Conexion.
    ''' </summary>
    Public Property Dsn() As String
        Get
            Return GetColumn("Dsn")
        End Get
        Set(ByVal Value As String)
            SetColumn("Dsn", Value)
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

    Public Property Empresapyg() As String
        Get
            Return GetColumn("Empresapyg")
        End Get
        Set(ByVal Value As String)
            SetColumn("Empresapyg", Value)
        End Set
    End Property

    Public Property Enviarfacturacioncartera() As Integer
        Get
            Return GetColumn("Enviarfacturacioncartera")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Enviarfacturacioncartera", Value)
        End Set
    End Property

    Public Property Grancontribuyente() As Integer
        Get
            Return GetColumn("Grancontribuyente")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Grancontribuyente", Value)
        End Set
    End Property

    Public Property Loginbd() As String
        Get
            Return GetColumn("Loginbd")
        End Get
        Set(ByVal Value As String)
            SetColumn("Loginbd", Value)
        End Set
    End Property

    ''' <summary>
    ''' Motor, Pais and Ubicacion are typed Decimal, although other numeric settings in this table
    ''' are Integer. Assigning an Integer to them widens implicitly.
    ''' </summary>
    Public Property Motor() As Decimal
        Get
            Return GetColumn("Motor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Motor", Value)
        End Set
    End Property

    ''' <summary>
    ''' Nit is a String column here and is not among the Where parameters.
    ''' </summary>
    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    ''' <summary>
    ''' Nombre is one of the two columns that Where can filter, through Where.Nombre.
    ''' </summary>
    Public Property Nombre() As String
        Get
            Return GetColumn("Nombre")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nombre", Value)
        End Set
    End Property

    Public Property PBVCompras() As Integer
        Get
            Return GetColumn("PBVCompras")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("PBVCompras", Value)
        End Set
    End Property

    Public Property Pais() As Decimal
        Get
            Return GetColumn("Pais")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Pais", Value)
        End Set
    End Property

    Public Property Passwordbd() As String
        Get
            Return GetColumn("Passwordbd")
        End Get
        Set(ByVal Value As String)
            SetColumn("Passwordbd", Value)
        End Set
    End Property

    Public Property Proveedor() As String
        Get
            Return GetColumn("Proveedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Proveedor", Value)
        End Set
    End Property

    Public Property Retieneica() As Integer
        Get
            Return GetColumn("Retieneica")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Retieneica", Value)
        End Set
    End Property

    Public Property Seguridadintegrada() As String
        Get
            Return GetColumn("Seguridadintegrada")
        End Get
        Set(ByVal Value As String)
            SetColumn("Seguridadintegrada", Value)
        End Set
    End Property

    Public Property Seguridadpersistente() As String
        Get
            Return GetColumn("Seguridadpersistente")
        End Get
        Set(ByVal Value As String)
            SetColumn("Seguridadpersistente", Value)
        End Set
    End Property

    Public Property Tempario_default() As String
        Get
            Return GetColumn("Tempario_default")
        End Get
        Set(ByVal Value As String)
            SetColumn("Tempario_default", Value)
        End Set
    End Property

    Public Property Ubicacion() As Decimal
        Get
            Return GetColumn("Ubicacion")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Ubicacion", Value)
        End Set
    End Property

    Public Property Wsordenescompras() As Integer
        Get
            Return GetColumn("Wsordenescompras")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Wsordenescompras", Value)
        End Set
    End Property

    Public Property Wspedidosclientes() As Integer
        Get
            Return GetColumn("Wspedidosclientes")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Wspedidosclientes", Value)
        End Set
    End Property

End Class
