''' <summary>
''' The TBLLIQUIDACION table.
''' </summary>
Public Class TBLLIQUIDACION
    Inherits SqlClientEntity

    Public Sub New()
        ' Numero is the only key column. LoadByPrimaryKey takes it as a String and passes it to
        ' LoadByKeys.
        MyBase.New("TBLLIQUIDACION", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Filtering through Where is limited to Numero and Ordencomproducciontextil, the two columns
    ''' added in WhereColumns. Columns such as Referencia or BODEGA cannot be filtered this way.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
        Public ReadOnly Property Ordencomproducciontextil As WhereParameter = Add("Ordencomproducciontextil")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' ColumnNames holds constants only for the two filterable columns, not for every property
        ''' below.
        ''' </summary>
        Public Const Numero As String = "Numero"
        Public Const Ordencomproducciontextil As String = "Ordencomproducciontextil"
    End Class

    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        Return LoadByKeys(Numero)
    End Function

    ''' <summary>
    ''' Anulado is an Integer rather than a Boolean, so whatever integer a caller writes is stored
    ''' and returned unchanged.
    ''' </summary>
    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    ''' <summary>
    ''' BODEGA and BODEGALIQUIDAR are two distinct columns, and setting one never touches the other.
    ''' </summary>
    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    Public Property BODEGALIQUIDAR() As String
        Get
            Return GetColumn("BODEGALIQUIDAR")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGALIQUIDAR", Value)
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
    ''' Consumoliquidar is stored on its own. Nothing in this class relates it to Totaltelaliquidada
    ''' or to the T1 to T6 consumo columns.
    ''' </summary>
    Public Property Consumoliquidar() As Decimal
        Get
            Return GetColumn("Consumoliquidar")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Consumoliquidar", Value)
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
    ''' FECHACREACION, Fecha and Fechaentrega are three separate Date columns. No setter fills one
    ''' from another, and each getter converts the stored value to Date.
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
    ''' Mes is a String kept apart from the Date columns, and nothing here derives it from Fecha.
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
    ''' Numero is both the key column and an ordinary settable property, so assigning it on a loaded
    ''' row changes the value held in the key column.
    ''' </summary>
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

    Public Property Ordencompra() As String
        Get
            Return GetColumn("Ordencompra")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ordencompra", Value)
        End Set
    End Property

    ''' <summary>
    ''' This is the second column added to WhereColumns. As a property it is a plain String with no
    ''' checks in its setter.
    ''' </summary>
    Public Property Ordencomproducciontextil() As String
        Get
            Return GetColumn("Ordencomproducciontextil")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ordencomproducciontextil", Value)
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

    ''' <summary>
    ''' SITIOENT, Tipoorden and ZONA are plain String columns whose setters write the value as
    ''' given.
    ''' </summary>
    Public Property SITIOENT() As String
        Get
            Return GetColumn("SITIOENT")
        End Get
        Set(ByVal Value As String)
            SetColumn("SITIOENT", Value)
        End Set
    End Property

    ''' <summary>
    ''' T1codigo to T6codigo pair with T1consumo to T6consumo of the same number. The six slots are
    ''' fixed columns, so a seventh pair would need new columns and new properties on both sides.
    ''' </summary>
    Public Property T1codigo() As String
        Get
            Return GetColumn("T1codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("T1codigo", Value)
        End Set
    End Property

    ''' <summary>
    ''' Each consumo is a Decimal stored exactly as assigned. This class does not sum the six into
    ''' Totaltelaliquidada; for example, consumos of 1.5 and 2.0 leave that total at whatever a
    ''' caller sets.
    ''' </summary>
    Public Property T1consumo() As Decimal
        Get
            Return GetColumn("T1consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("T1consumo", Value)
        End Set
    End Property

    Public Property T2codigo() As String
        Get
            Return GetColumn("T2codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("T2codigo", Value)
        End Set
    End Property

    Public Property T2consumo() As Decimal
        Get
            Return GetColumn("T2consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("T2consumo", Value)
        End Set
    End Property

    Public Property T3codigo() As String
        Get
            Return GetColumn("T3codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("T3codigo", Value)
        End Set
    End Property

    Public Property T3consumo() As Decimal
        Get
            Return GetColumn("T3consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("T3consumo", Value)
        End Set
    End Property

    Public Property T4codigo() As String
        Get
            Return GetColumn("T4codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("T4codigo", Value)
        End Set
    End Property

    Public Property T4consumo() As Decimal
        Get
            Return GetColumn("T4consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("T4consumo", Value)
        End Set
    End Property

    Public Property T5codigo() As String
        Get
            Return GetColumn("T5codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("T5codigo", Value)
        End Set
    End Property

    Public Property T5consumo() As Decimal
        Get
            Return GetColumn("T5consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("T5consumo", Value)
        End Set
    End Property

    Public Property T6codigo() As String
        Get
            Return GetColumn("T6codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("T6codigo", Value)
        End Set
    End Property

    Public Property T6consumo() As Decimal
        Get
            Return GetColumn("T6consumo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("T6consumo", Value)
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
    ''' Totalprendasconfeccionar is declared Decimal, so fractional values pass through the property
    ''' unchanged.
    ''' </summary>
    Public Property Totalprendasconfeccionar() As Decimal
        Get
            Return GetColumn("Totalprendasconfeccionar")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Totalprendasconfeccionar", Value)
        End Set
    End Property

    Public Property Totaltelaliquidada() As Decimal
        Get
            Return GetColumn("Totaltelaliquidada")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Totaltelaliquidada", Value)
        End Set
    End Property

    ''' <summary>
    ''' Valor is a Decimal here, while TBLINICIO declares its Valor as Integer. The same name
    ''' carries a different type in each table.
    ''' </summary>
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
