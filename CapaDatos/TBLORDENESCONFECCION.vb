''' <summary>
''' The TBLORDENESCONFECCION table.
''' </summary>
Public Class TBLORDENESCONFECCION
    Inherits SqlClientEntity

    ''' <summary>
    ''' Passes the table name and a one-element key list naming Numero, so the entity treats Numero
    ''' as its only key column. The second argument is Nothing here, while the details entity passes
    ''' Id in that position.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLORDENESCONFECCION", Nothing, New String() {"Numero"})
        ' Set right after the base constructor, so every later load through this instance uses the
        ' connection string that Conectar.Conexion holds when the object is built.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The auto-property initializer builds the filter object once per instance and hands it to
    ''' Track before the constructor body runs. Conditions set on it therefore belong to this entity
    ''' only.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Lists the only columns that can be filtered through Where. Any other column of the table has
    ''' no filter parameter here.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' The string given to Add must match the table's column name exactly, because the
        ''' parameter is tied to the column by that name and not by the property name.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Forwards the single key value to LoadByKeys, matching the one-column key list given to the
    ''' base constructor, and returns whatever Boolean LoadByKeys reports.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' Each column property reads and writes through GetColumn and SetColumn, keyed by the literal
    ''' column name. The getter converts the stored value to the declared type on return. A misspelt
    ''' name still compiles but reaches a different or missing column.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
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

    Public Property BODEGAINSUMOS() As String
        Get
            Return GetColumn("BODEGAINSUMOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGAINSUMOS", Value)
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

    Public Property Campana() As String
        Get
            Return GetColumn("Campana")
        End Get
        Set(ByVal Value As String)
            SetColumn("Campana", Value)
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as given. No code in this class derives it from detail rows or from any other
    ''' column.
    ''' </summary>
    Public Property Consumotela() As Decimal
        Get
            Return GetColumn("Consumotela")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Consumotela", Value)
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
    ''' FECHACREACION, Fecha and Fechaentrega are three independent date columns. Setting one never
    ''' changes the others.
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

    Public Property Fechaentrega() As Date
        Get
            Return GetColumn("Fechaentrega")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fechaentrega", Value)
        End Set
    End Property

    ''' <summary>
    ''' Mes is kept as text, apart from Fecha. Nothing here keeps the two in step, so callers must
    ''' set both.
    ''' </summary>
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
    ''' This is the key column that LoadByPrimaryKey searches on and the only column Where can
    ''' filter on. Changing it on a loaded row changes the value that identifies that row.
    ''' </summary>
    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    Public Property Numeroliquidacion() As String
        Get
            Return GetColumn("Numeroliquidacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numeroliquidacion", Value)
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

    Public Property Ordencompra() As String
        Get
            Return GetColumn("Ordencompra")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ordencompra", Value)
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

    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
        End Set
    End Property

    Public Property SITIOENT() As String
        Get
            Return GetColumn("SITIOENT")
        End Get
        Set(ByVal Value As String)
            SetColumn("SITIOENT", Value)
        End Set
    End Property

    Public Property Tipoorden() As String
        Get
            Return GetColumn("Tipoorden")
        End Get
        Set(ByVal Value As String)
            SetColumn("Tipoorden", Value)
        End Set
    End Property

    ''' <summary>
    ''' Declared Decimal, so fractional counts are accepted. Like Valor, it is not computed from
    ''' other columns in this class.
    ''' </summary>
    Public Property Totalprendasconfeccionar() As Decimal
        Get
            Return GetColumn("Totalprendasconfeccionar")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Totalprendasconfeccionar", Value)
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

End Class
