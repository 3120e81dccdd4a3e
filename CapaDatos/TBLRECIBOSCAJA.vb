''' <summary>
''' The TBLRECIBOSCAJA table.
''' </summary>
Public Class TBLRECIBOSCAJA
    Inherits EntidadGenerica

    ''' <summary>
    ''' Unlike most tables here, this one derives from EntidadGenerica. The key column is Numero,
    ''' and the starting connection string comes from Conectar.Conexion.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLRECIBOSCAJA", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Filters exist only for Nit and Numero. No other column of this table can be filtered through
    ''' Where.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Constants cover only the two filterable columns. Every other column name is a literal inside
    ''' its property.
    ''' </summary>
    Public Class ColumnNames
        Public Const Nit As String = "Nit"
        Public Const Numero As String = "Numero"
    End Class

    ''' <summary>
    ''' Numero is passed as text, for example "105", even though UltimoFacturaInsertada treats the
    ''' column as an integer.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' Anulado, Espera and IMPRIMIRSALDO are Integer properties. The value from GetColumn is
    ''' converted to Integer on return, so the stored value must be convertible.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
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

    Public Property Cuentacontable() As String
        Get
            Return GetColumn("Cuentacontable")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuentacontable", Value)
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

    Public Property Espera() As Integer
        Get
            Return GetColumn("Espera")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Espera", Value)
        End Set
    End Property

    ''' <summary>
    ''' FECHACREACION and Fecha are two separate Date columns. Each getter converts its own column's
    ''' value to Date.
    ''' </summary>
    Public Property FECHACREACION() As Date
        Get
            Return GetColumn("FECHACREACION")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHACREACION", Value)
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

    Public Property IMPRIMIRSALDO() As Integer
        Get
            Return GetColumn("IMPRIMIRSALDO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("IMPRIMIRSALDO", Value)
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

    Public Property NUM_DOC_ESPERA() As String
        Get
            Return GetColumn("NUM_DOC_ESPERA")
        End Get
        Set(ByVal Value As String)
            SetColumn("NUM_DOC_ESPERA", Value)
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
    ''' The key column named in the constructor. It is read and written as text, although the MAX
    ''' query casts it to int.
    ''' </summary>
    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    ''' <summary>
    ''' SALDO and Valor are Decimal, so a value such as 0.1 is held exactly instead of with binary
    ''' rounding.
    ''' </summary>
    Public Property SALDO() As Decimal
        Get
            Return GetColumn("SALDO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("SALDO", Value)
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

    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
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

    ''' <summary>The highest NUMERO in TBLRECIBOSCAJA, the number of the last cash receipt inserted; 0 when there is none.</summary>
    Public Function UltimoFacturaInsertada() As Integer
        ' The CAST makes MAX compare numbers, not text. For Numero values "9" and "10", a text MAX
        ' would give "9", while this query gives 10. SQL Server stops the query with a conversion
        ' error if any Numero cannot be cast to int. If replaces a Nothing result with 0, and CInt
        ' converts whatever remains.
        Return CInt(If(LoadFromRawSql("SELECT MAX(CAST(NUMERO AS INT)) FROM [TBLRECIBOSCAJA]"), 0))
    End Function

End Class
