''' <summary>
''' The TBLFACTURASTMP table.
''' </summary>
Public Class TBLFACTURASTMP
    Inherits SqlClientEntity

    ''' <summary>
    ''' Public constructor for TBLFACTURASTMP itself; it takes no table name, so an object built
    ''' this way always maps to TBLFACTURASTMP.
    ''' </summary>
    Public Sub New()
        ' Chains to the protected constructor instead of calling MyBase.New directly. That way the
        ' key list and the connection string are set in one place for both TBLFACTURASTMP and
        ' TBLFACTURASR, which passes "TBLFACTURASR" through the same path.
        Me.New("TBLFACTURASTMP")
    End Sub

    ''' <summary>For a table with the same columns, such as TBLFACTURASR.</summary>
    Protected Sub New(ByVal Tabla As String)
        ' The key array holds the single column NUMERO, and LoadByPrimaryKey passes exactly one
        ' value, so the two must stay in step if the key ever gains a column. The second base
        ' argument is passed as Nothing.
        MyBase.New(Tabla, Nothing, New String() {"NUMERO"})
        ' ConnectionString is read from Conectar.Conexion each time an instance is built, so each
        ' object takes whatever that value holds at its creation. It is assigned after MyBase.New
        ' returns and after the Where initializer has run, because VB runs instance initializers
        ' right after the base constructor call.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Each instance gets its own WhereColumns, handed to Track before it is exposed. The property
    ''' is read-only, so callers can change the parameters inside it but cannot replace the object.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Filter parameters for this table; a column can be filtered through Where only if it is added
    ''' here.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' NUMERO is the only filterable column, created by Add with the same name string used by
        ''' the key array and by the NUMERO property. Filtering on any other column needs another
        ''' Add line here.
        ''' </summary>
        Public ReadOnly Property NUMERO As WhereParameter = Add("NUMERO")
    End Class

    ''' <summary>
    ''' Constant column names for callers. It lists only NUMERO, while the properties below repeat
    ''' their column names as literals.
    ''' </summary>
    Public Class ColumnNames
        Public Const NUMERO As String = "NUMERO"
    End Class

    ''' <summary>
    ''' Loads the row whose NUMERO equals the argument and returns the Boolean from LoadByKeys
    ''' unchanged. The single argument lines up with the single key column given in the constructor.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal NUMERO As String) As Boolean
        Return LoadByKeys(NUMERO)
    End Function

    ''' <summary>
    ''' Every property below follows one pattern. The getter reads GetColumn with a literal column
    ''' name, and VB converts the result to the declared type on return; the setter hands the value
    ''' to SetColumn under the same literal. Getter and setter strings must match each other and the
    ''' table's column exactly, or reads and writes go to different columns. Because TBLFACTURASR
    ''' inherits this class, any change here changes that table's mapping too.
    ''' </summary>
    Public Property ANTICIPO() As Decimal
        Get
            Return GetColumn("ANTICIPO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("ANTICIPO", Value)
        End Set
    End Property

    Public Property ANTICIPOIVA() As Decimal
        Get
            Return GetColumn("ANTICIPOIVA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("ANTICIPOIVA", Value)
        End Set
    End Property

    ''' <summary>
    ''' ANULADO is an Integer, not a Boolean, so callers read and write it as a number.
    ''' </summary>
    Public Property ANULADO() As Integer
        Get
            Return GetColumn("ANULADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ANULADO", Value)
        End Set
    End Property

    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    Public Property CLAVEUSUARIO() As String
        Get
            Return GetColumn("CLAVEUSUARIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLAVEUSUARIO", Value)
        End Set
    End Property

    Public Property CODIGORETENCION() As String
        Get
            Return GetColumn("CODIGORETENCION")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGORETENCION", Value)
        End Set
    End Property

    ''' <summary>
    ''' CPAGO is an Integer while FORMAPAGO below is a String; they are separate columns, and
    ''' setting one does not touch the other.
    ''' </summary>
    Public Property CPAGO() As Integer
        Get
            Return GetColumn("CPAGO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("CPAGO", Value)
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

    Public Property DEVUELTO() As Decimal
        Get
            Return GetColumn("DEVUELTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DEVUELTO", Value)
        End Set
    End Property

    Public Property DIRECCIONENTREGA() As String
        Get
            Return GetColumn("DIRECCIONENTREGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("DIRECCIONENTREGA", Value)
        End Set
    End Property

    Public Property DOCUMENTO() As String
        Get
            Return GetColumn("DOCUMENTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("DOCUMENTO", Value)
        End Set
    End Property

    Public Property DOMICILIO() As String
        Get
            Return GetColumn("DOMICILIO")
        End Get
        Set(ByVal Value As String)
            SetColumn("DOMICILIO", Value)
        End Set
    End Property

    ''' <summary>
    ''' ESPERA is an Integer; NUM_DOC_ESPERA further down is a separate String column that is set on
    ''' its own.
    ''' </summary>
    Public Property ESPERA() As Integer
        Get
            Return GetColumn("ESPERA")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ESPERA", Value)
        End Set
    End Property

    ''' <summary>
    ''' FECHA, FECHACREACION and VENCIMIENTO are typed Date. No property links VENCIMIENTO to FECHA,
    ''' so any due-date arithmetic is left to callers.
    ''' </summary>
    Public Property FECHA() As Date
        Get
            Return GetColumn("FECHA")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHA", Value)
        End Set
    End Property

    Public Property FECHACREACION() As Date
        Get
            Return GetColumn("FECHACREACION")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHACREACION", Value)
        End Set
    End Property

    Public Property FORMAPAGO() As String
        Get
            Return GetColumn("FORMAPAGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("FORMAPAGO", Value)
        End Set
    End Property

    Public Property ICOTERM() As String
        Get
            Return GetColumn("ICOTERM")
        End Get
        Set(ByVal Value As String)
            SetColumn("ICOTERM", Value)
        End Set
    End Property

    Public Property IMPRESO() As Integer
        Get
            Return GetColumn("IMPRESO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("IMPRESO", Value)
        End Set
    End Property

    ''' <summary>
    ''' No amount in this class is computed: no property reads another, so VALOR, IVA, DESCUENTO and
    ''' the retention amounts are stored exactly as set.
    ''' </summary>
    Public Property IVA() As Decimal
        Get
            Return GetColumn("IVA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("IVA", Value)
        End Set
    End Property

    ''' <summary>
    ''' MES is stored as a String, not as a number or a Date, and is not derived from FECHA.
    ''' </summary>
    Public Property MES() As String
        Get
            Return GetColumn("MES")
        End Get
        Set(ByVal Value As String)
            SetColumn("MES", Value)
        End Set
    End Property

    Public Property MESA() As String
        Get
            Return GetColumn("MESA")
        End Get
        Set(ByVal Value As String)
            SetColumn("MESA", Value)
        End Set
    End Property

    Public Property NIT() As String
        Get
            Return GetColumn("NIT")
        End Get
        Set(ByVal Value As String)
            SetColumn("NIT", Value)
        End Set
    End Property

    ''' <summary>
    ''' NUMERO is the key column used by the constructor's key array, LoadByPrimaryKey and
    ''' Where.NUMERO. Setting it on a loaded row changes the value that identifies that row.
    ''' </summary>
    Public Property NUMERO() As String
        Get
            Return GetColumn("NUMERO")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUMERO", Value)
        End Set
    End Property

    Public Property NUM_DOC_ESPERA() As String
        Get
            Return GetColumn("NUM_DOC_ESPERA")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUM_DOC_ESPERA", Value)
        End Set
    End Property

    Public Property OBSERVACION() As String
        Get
            Return GetColumn("OBSERVACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACION", Value)
        End Set
    End Property

    Public Property OBSERVACIONC() As String
        Get
            Return GetColumn("OBSERVACIONC")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONC", Value)
        End Set
    End Property

    Public Property OBSERVACIOND() As String
        Get
            Return GetColumn("OBSERVACIOND")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIOND", Value)
        End Set
    End Property

    ''' <summary>
    ''' OBSERVACION, OBSERVACIONC, OBSERVACIOND, OBSERVACIONES and OBSERVACIONT are five distinct
    ''' String columns. Their names differ only by trailing letters, so each literal must stay
    ''' exactly as written.
    ''' </summary>
    Public Property OBSERVACIONES() As String
        Get
            Return GetColumn("OBSERVACIONES")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONES", Value)
        End Set
    End Property

    Public Property OBSERVACIONT() As String
        Get
            Return GetColumn("OBSERVACIONT")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONT", Value)
        End Set
    End Property

    Public Property ORDENCOMPRA() As String
        Get
            Return GetColumn("ORDENCOMPRA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ORDENCOMPRA", Value)
        End Set
    End Property

    Public Property ORIGINARIA() As Integer
        Get
            Return GetColumn("ORIGINARIA")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ORIGINARIA", Value)
        End Set
    End Property

    Public Property PEDIDO() As String
        Get
            Return GetColumn("PEDIDO")
        End Get
        Set(ByVal Value As String)
            SetColumn("PEDIDO", Value)
        End Set
    End Property

    Public Property PESOBRUTO() As Decimal
        Get
            Return GetColumn("PESOBRUTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PESOBRUTO", Value)
        End Set
    End Property

    Public Property PESONETO() As Decimal
        Get
            Return GetColumn("PESONETO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PESONETO", Value)
        End Set
    End Property

    Public Property PLAZO() As Decimal
        Get
            Return GetColumn("PLAZO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PLAZO", Value)
        End Set
    End Property

    ''' <summary>
    ''' PROPINA is a Decimal but PROPINAEFECTIVO below is an Integer. A fractional value assigned to
    ''' the Integer property is rounded by VB's conversion before it reaches SetColumn: 2.5 gives 2
    ''' and 3.5 gives 4, since halves round to even.
    ''' </summary>
    Public Property PROPINA() As Decimal
        Get
            Return GetColumn("PROPINA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PROPINA", Value)
        End Set
    End Property

    Public Property PROPINAEFECTIVO() As Integer
        Get
            Return GetColumn("PROPINAEFECTIVO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("PROPINAEFECTIVO", Value)
        End Set
    End Property

    Public Property PUERTOEMBARQUE() As String
        Get
            Return GetColumn("PUERTOEMBARQUE")
        End Get
        Set(ByVal Value As String)
            SetColumn("PUERTOEMBARQUE", Value)
        End Set
    End Property

    Public Property PUERTOLLEGADA() As String
        Get
            Return GetColumn("PUERTOLLEGADA")
        End Get
        Set(ByVal Value As String)
            SetColumn("PUERTOLLEGADA", Value)
        End Set
    End Property

    ''' <summary>
    ''' RECIBIDO and DEVUELTO are independent Decimal columns; no property computes one from the
    ''' other.
    ''' </summary>
    Public Property RECIBIDO() As Decimal
        Get
            Return GetColumn("RECIBIDO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RECIBIDO", Value)
        End Set
    End Property

    Public Property REMISION() As String
        Get
            Return GetColumn("REMISION")
        End Get
        Set(ByVal Value As String)
            SetColumn("REMISION", Value)
        End Set
    End Property

    Public Property RETEFUENTE() As Decimal
        Get
            Return GetColumn("RETEFUENTE")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RETEFUENTE", Value)
        End Set
    End Property

    Public Property RETENCIONICA() As Decimal
        Get
            Return GetColumn("RETENCIONICA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RETENCIONICA", Value)
        End Set
    End Property

    Public Property SERIALES() As Integer
        Get
            Return GetColumn("SERIALES")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("SERIALES", Value)
        End Set
    End Property

    ''' <summary>
    ''' TASACAMBIO is a Decimal, so a fractional rate is kept exactly as set rather than as a binary
    ''' floating value.
    ''' </summary>
    Public Property TASACAMBIO() As Decimal
        Get
            Return GetColumn("TASACAMBIO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TASACAMBIO", Value)
        End Set
    End Property

    Public Property TERMINAL() As String
        Get
            Return GetColumn("TERMINAL")
        End Get
        Set(ByVal Value As String)
            SetColumn("TERMINAL", Value)
        End Set
    End Property

    Public Property TOTALBULTOS() As Decimal
        Get
            Return GetColumn("TOTALBULTOS")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TOTALBULTOS", Value)
        End Set
    End Property

    ''' <summary>
    ''' TRASLADO_GM keeps its underscore in both the property name and the column string, and it
    ''' holds an Integer.
    ''' </summary>
    Public Property TRASLADO_GM() As Integer
        Get
            Return GetColumn("TRASLADO_GM")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TRASLADO_GM", Value)
        End Set
    End Property

    Public Property VALOR() As Decimal
        Get
            Return GetColumn("VALOR")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALOR", Value)
        End Set
    End Property

    Public Property VALORDOMICILIO() As Decimal
        Get
            Return GetColumn("VALORDOMICILIO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALORDOMICILIO", Value)
        End Set
    End Property

    Public Property VENCIMIENTO() As Date
        Get
            Return GetColumn("VENCIMIENTO")
        End Get
        Set(ByVal Value As Date)
            SetColumn("VENCIMIENTO", Value)
        End Set
    End Property

    Public Property VENDEDOR() As String
        Get
            Return GetColumn("VENDEDOR")
        End Get
        Set(ByVal Value As String)
            SetColumn("VENDEDOR", Value)
        End Set
    End Property

    ''' <summary>
    ''' ZONA is the last mapped column. A column added to the table is not read or written through
    ''' this class until a property like these is added.
    ''' </summary>
    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

End Class
