''' <summary>
''' The TBLORDENESCOMPRAS table.
''' </summary>
Public Class TBLORDENESCOMPRAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' The key list contains only Numero, and Nothing is passed as the second base argument.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLORDENESCOMPRAS", Nothing, New String() {"Numero"})
        ' Each instance picks up the shared Conectar.Conexion connection string.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The tracked filter exposes Nit rather than the key column Numero, so a Where condition can
    ''' return several orders sharing one Nit.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
    End Class

    ''' <summary>
    ''' Loading by key uses Numero, matching the key list, not the Nit column exposed through Where.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    ''' <summary>
    ''' BODEGA is a plain string column here, not a key as it is in TBLMOVIMIENTOSPRODUCCION.
    ''' </summary>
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

    ''' <summary>
    ''' Descuento, Iva and Valor are independent Decimal columns; nothing in this class computes
    ''' Valor from the other two, so callers must keep them consistent.
    ''' </summary>
    Public Property Descuento() As Decimal
        Get
            Return GetColumn("Descuento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Descuento", Value)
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

    Public Property Factura() As String
        Get
            Return GetColumn("Factura")
        End Get
        Set(ByVal Value As String)
            SetColumn("Factura", Value)
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property Iva() As Decimal
        Get
            Return GetColumn("Iva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Iva", Value)
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return GetColumn("Mes")
        End Get
        Set(ByVal Value As String)
            SetColumn("Mes", Value)
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
        End Set
    End Property

    ''' <summary>
    ''' Nocartera is an Integer column; the getter converts the stored value to Integer and no range
    ''' is enforced.
    ''' </summary>
    Public Property Nocartera() As Integer
        Get
            Return GetColumn("Nocartera")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Nocartera", Value)
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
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
    ''' TASACAMBIO is stored as a Decimal and is not applied to Valor or any other amount by this
    ''' class.
    ''' </summary>
    Public Property TASACAMBIO() As Decimal
        Get
            Return GetColumn("TASACAMBIO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TASACAMBIO", Value)
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor", Value)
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

    ''' <summary>The purchase orders whose Numero contains the text, in ascending Numero.</summary>
    Public Function ListarFacturasPorNumero(ByVal Numero As String) As DataTable
        ' The {0} placeholder receives "%" & Numero & "%" as a separate argument, giving a
        ' substring match: "7" becomes "%7%" and matches "0700" and "A17"; Nothing or "" becomes
        ' "%%", and % or _ typed into Numero act as wildcards; if Numero holds text, the ascending
        ' sort places "10" before "9".
        LoadFromRawSql("SELECT * FROM [TBLORDENESCOMPRAS] WHERE Numero LIKE {0} ORDER BY Numero", "%" & Numero & "%")
        ' DefaultView.ToTable returns a new DataTable with the rows the view currently shows, so
        ' callers do not hold the entity's internal table.
        Return DefaultView.ToTable()
    End Function

End Class
