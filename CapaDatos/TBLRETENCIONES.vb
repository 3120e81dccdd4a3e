''' <summary>
''' The TBLRETENCIONES table.
''' </summary>
Public Class TBLRETENCIONES
    Inherits SqlClientEntity

    ''' <summary>
    ''' Table TBLRETENCIONES, keyed by the Retencion column rather than CODIGO, on the
    ''' Conectar.Conexion connection string.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLRETENCIONES", Nothing, New String() {"Retencion"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only the key column Retencion has a filter parameter. No filter is declared for any other
    ''' column of this table.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Retencion As WhereParameter = Add("Retencion")
    End Class

    ''' <summary>
    ''' Retencion is text, and this one value fills the one-entry key array passed to the base
    ''' constructor.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Retencion As String) As Boolean
        Return LoadByKeys(Retencion)
    End Function

    ''' <summary>
    ''' Anticipoiva, Base, Porcentaje and Retencioniva are Decimal, so values such as 2.5 are held
    ''' exactly. Each getter converts the GetColumn value to Decimal.
    ''' </summary>
    Public Property Anticipoiva() As Decimal
        Get
            Return GetColumn("Anticipoiva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Anticipoiva", Value)
        End Set
    End Property

    Public Property Base() As Decimal
        Get
            Return GetColumn("Base")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Base", Value)
        End Set
    End Property

    ''' <summary>
    ''' The Cuenta and Detalle properties are text columns whose names mix case and underscores. The
    ''' strings given to GetColumn and SetColumn are their only link to the table, so a misspelling
    ''' is not caught at compile time.
    ''' </summary>
    Public Property Cuenta_autoreteFuente_Autorete() As String
        Get
            Return GetColumn("Cuenta_autoreteFuente_Autorete")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuenta_autoreteFuente_Autorete", Value)
        End Set
    End Property

    Public Property Cuenta_autoreteIVA_SIMPLIFI() As String
        Get
            Return GetColumn("Cuenta_autoreteIVA_SIMPLIFI")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuenta_autoreteIVA_SIMPLIFI", Value)
        End Set
    End Property

    Public Property Cuenta_compras_SIMPLIFI() As String
        Get
            Return GetColumn("Cuenta_compras_SIMPLIFI")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuenta_compras_SIMPLIFI", Value)
        End Set
    End Property

    ''' <summary>
    ''' Cuentacompras and Cuentaventas are separate text columns from Cuenta_compras_SIMPLIFI. Each
    ''' property reads and writes only its own literal.
    ''' </summary>
    Public Property Cuentacompras() As String
        Get
            Return GetColumn("Cuentacompras")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuentacompras", Value)
        End Set
    End Property

    Public Property Cuentaventas() As String
        Get
            Return GetColumn("Cuentaventas")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuentaventas", Value)
        End Set
    End Property

    Public Property Detallecompras() As String
        Get
            Return GetColumn("Detallecompras")
        End Get
        Set(ByVal Value As String)
            SetColumn("Detallecompras", Value)
        End Set
    End Property

    Public Property Detalleventas() As String
        Get
            Return GetColumn("Detalleventas")
        End Get
        Set(ByVal Value As String)
            SetColumn("Detalleventas", Value)
        End Set
    End Property

    Public Property Porcentaje() As Decimal
        Get
            Return GetColumn("Porcentaje")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Porcentaje", Value)
        End Set
    End Property

    ''' <summary>
    ''' Key property. There is no ColumnNames class here, so "Retencion" is repeated as a literal in
    ''' the constructor, in Where and in this property.
    ''' </summary>
    Public Property Retencion() As String
        Get
            Return GetColumn("Retencion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Retencion", Value)
        End Set
    End Property

    Public Property Retencioniva() As Decimal
        Get
            Return GetColumn("Retencioniva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Retencioniva", Value)
        End Set
    End Property

End Class
