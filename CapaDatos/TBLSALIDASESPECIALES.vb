''' <summary>
''' The TBLSALIDASESPECIALES table.
''' </summary>
Public Class TBLSALIDASESPECIALES
    Inherits EntidadGenerica

    ''' <summary>
    ''' Derives from EntidadGenerica. Unlike every other table here, it passes "NUMERO" as the
    ''' second constructor argument as well as naming it as the key. The connection string starts as
    ''' Conectar.Conexion.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLSALIDASESPECIALES", "NUMERO", New String() {"NUMERO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' NUMERO is the only column that can be filtered through Where.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property NUMERO As WhereParameter = Add("NUMERO")
    End Class

    ''' <summary>
    ''' ColumnNames holds only constants, so MetadataName.NUMERO gives the same text as
    ''' ColumnNames.NUMERO. VB allows a constant to be read through an instance.
    ''' </summary>
    Public ReadOnly Property MetadataName As New ColumnNames()

    Public Class ColumnNames
        Public Const NUMERO As String = "NUMERO"
    End Class

    ''' <summary>
    ''' The key comes in as text, for example "42", while the NUMERO property reads and writes it as
    ''' Integer.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal NUMERO As String) As Boolean
        Return LoadByKeys(NUMERO)
    End Function

    ''' <summary>
    ''' ANULADO, ESPERA and TRASLADO_PYG are Integer properties. GetColumn's value is converted to
    ''' Integer on return, so it must be convertible.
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

    Public Property CLIENTE() As String
        Get
            Return GetColumn("CLIENTE")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLIENTE", Value)
        End Set
    End Property

    ''' <summary>
    ''' CUENTACREDITO and CUENTADEBITO are two separate text columns. Swapping their literals in a
    ''' getter or setter would compile without error.
    ''' </summary>
    Public Property CUENTACREDITO() As String
        Get
            Return GetColumn("CUENTACREDITO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTACREDITO", Value)
        End Set
    End Property

    Public Property CUENTADEBITO() As String
        Get
            Return GetColumn("CUENTADEBITO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTADEBITO", Value)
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

    Public Property ESPERA() As Integer
        Get
            Return GetColumn("ESPERA")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ESPERA", Value)
        End Set
    End Property

    ''' <summary>
    ''' FECHA and FECHACREACION are separate Date columns, each converted on its own read.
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

    ''' <summary>
    ''' IDORDENP is stored as text, while PLANPRODUCCION below is Decimal.
    ''' </summary>
    Public Property IDORDENP() As String
        Get
            Return GetColumn("IDORDENP")
        End Get
        Set(ByVal Value As String)
            SetColumn("IDORDENP", Value)
        End Set
    End Property

    Public Property MES() As String
        Get
            Return GetColumn("MES")
        End Get
        Set(ByVal Value As String)
            SetColumn("MES", Value)
        End Set
    End Property

    ''' <summary>
    ''' Integer here, unlike the text Numero keys of TBLRECIBOSCAJA and TBLREMISIONES. Setting it
    ''' writes an Integer into the key column.
    ''' </summary>
    Public Property NUMERO() As Integer
        Get
            Return GetColumn("NUMERO")
        End Get
        Set(ByVal Value As Integer)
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

    Public Property OBSERVACIONES() As String
        Get
            Return GetColumn("OBSERVACIONES")
        End Get
        Set(ByVal Value As String)
            SetColumn("OBSERVACIONES", Value)
        End Set
    End Property

    ''' <summary>
    ''' Decimal, so fractional values such as 2.5 stay exact.
    ''' </summary>
    Public Property PLANPRODUCCION() As Decimal
        Get
            Return GetColumn("PLANPRODUCCION")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PLANPRODUCCION", Value)
        End Set
    End Property

    Public Property PUESTOTRABAJO() As String
        Get
            Return GetColumn("PUESTOTRABAJO")
        End Get
        Set(ByVal Value As String)
            SetColumn("PUESTOTRABAJO", Value)
        End Set
    End Property

    Public Property TRASLADO_PYG() As Integer
        Get
            Return GetColumn("TRASLADO_PYG")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TRASLADO_PYG", Value)
        End Set
    End Property

    ''' <summary>
    ''' VALOR is Decimal, converted from GetColumn's value on every read.
    ''' </summary>
    Public Property VALOR() As Decimal
        Get
            Return GetColumn("VALOR")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALOR", Value)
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

    Public Property ZONA() As String
        Get
            Return GetColumn("ZONA")
        End Get
        Set(ByVal Value As String)
            SetColumn("ZONA", Value)
        End Set
    End Property

    ''' <summary>The highest NUMERO in TBLSALIDASESPECIALES, the number of the last special exit inserted; 0 when there is none.</summary>
    Public Function UltimaSalidaEspecialInsertada() As Integer
        ' Uses the same numeric MAX as TBLRECIBOSCAJA. Casting to INT ranks 10 above 9, which text
        ' comparison would not. Any NUMERO that SQL Server cannot cast stops the query with an
        ' error, and a Nothing result becomes 0 through If before CInt.
        Return CInt(If(LoadFromRawSql("SELECT MAX(CAST(NUMERO AS INT)) FROM [TBLSALIDASESPECIALES]"), 0))
    End Function

    ''' <summary>Like UltimaSalidaEspecialInsertada, read through the connection string Conexion.</summary>
    Public Function UltimoEntradaEspecialInsertada2(ByVal Conexion As String) As Integer
        ' Replaces the connection string on this instance for good, not just for this call, so
        ' later queries on the same object also use Conexion. The assignment must come before the
        ' call so the MAX query runs against that database.
        ConnectionString = Conexion
        ' Delegates to UltimaSalidaEspecialInsertada, so it returns the highest NUMERO of
        ' TBLSALIDASESPECIALES in the database that Conexion points to.
        Return UltimaSalidaEspecialInsertada()
    End Function

End Class
