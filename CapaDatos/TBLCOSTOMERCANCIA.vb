''' <summary>
''' The TBLCOSTOMERCANCIA table.
''' </summary>
Public Class TBLCOSTOMERCANCIA
    Inherits SqlClientEntity

    Public Sub New()
        ' A composite key of three columns in this order: Id, Bodega, Orden. No WhereColumns set
        ' is declared for this table.
        MyBase.New("TBLCOSTOMERCANCIA", Nothing, New String() {"Id", "Bodega", "Orden"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The values reach LoadByKeys in the same order as the key array. For example,
    ''' LoadByPrimaryKey("A1", "02", 3) looks up Id "A1", Bodega "02" and Orden 3. Swapping Id and
    ''' Bodega still compiles, since both are Strings, but it searches the wrong columns.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As String, ByVal Bodega As String, ByVal Orden As Integer) As Boolean
        Return LoadByKeys(Id, Bodega, Orden)
    End Function

    ''' <summary>
    ''' Integer rather than Boolean, like Anulado in TBLCOMPRAS.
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
    ''' Part of the key. Together with Id and Orden it identifies one row, so the same Id can appear
    ''' once for each Bodega and Orden pair.
    ''' </summary>
    Public Property Bodega() As String
        Get
            Return GetColumn("Bodega")
        End Get
        Set(ByVal Value As String)
            SetColumn("Bodega", Value)
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
        End Set
    End Property

    Public Property Ccostos() As String
        Get
            Return GetColumn("Ccostos")
        End Get
        Set(ByVal Value As String)
            SetColumn("Ccostos", Value)
        End Set
    End Property

    Public Property Costo_inicial() As Decimal
        Get
            Return GetColumn("Costo_inicial")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Costo_inicial", Value)
        End Set
    End Property

    ''' <summary>
    ''' Each cost has a plain column and an _ajustado column: Costo_inicial, Costo_mercancia and
    ''' Ultimo_costo. They are separate Decimal columns, and this class derives neither one from the
    ''' other.
    ''' </summary>
    Public Property Costo_inicial_ajustado() As Decimal
        Get
            Return GetColumn("Costo_inicial_ajustado")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Costo_inicial_ajustado", Value)
        End Set
    End Property

    Public Property Costo_mercancia() As Decimal
        Get
            Return GetColumn("Costo_mercancia")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Costo_mercancia", Value)
        End Set
    End Property

    Public Property Costo_mercancia_ajustado() As Decimal
        Get
            Return GetColumn("Costo_mercancia_ajustado")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Costo_mercancia_ajustado", Value)
        End Set
    End Property

    Public Property Descuento() As Decimal
        Get
            Return GetColumn("Descuento")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Descuento", Value)
        End Set
    End Property

    Public Property Ensamblado() As Integer
        Get
            Return GetColumn("Ensamblado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Ensamblado", Value)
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

    ''' <summary>
    ''' The first key column and the first argument of LoadByPrimaryKey.
    ''' </summary>
    Public Property Id() As String
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As String)
            SetColumn("Id", Value)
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

    ''' <summary>
    ''' Not part of the key, so several rows can share the same Numero.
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
    ''' The Integer key column and the last value LoadByPrimaryKey takes.
    ''' </summary>
    Public Property Orden() As Integer
        Get
            Return GetColumn("Orden")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Orden", Value)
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
    ''' Saldo_acumulado and Saldo_inicial are stored Decimal values. Nothing here computes one from
    ''' the other.
    ''' </summary>
    Public Property Saldo_acumulado() As Decimal
        Get
            Return GetColumn("Saldo_acumulado")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Saldo_acumulado", Value)
        End Set
    End Property

    Public Property Saldo_inicial() As Decimal
        Get
            Return GetColumn("Saldo_inicial")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Saldo_inicial", Value)
        End Set
    End Property

    Public Property Ultimo_costo() As Decimal
        Get
            Return GetColumn("Ultimo_costo")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Ultimo_costo", Value)
        End Set
    End Property

    Public Property Ultimo_costo_ajustado() As Decimal
        Get
            Return GetColumn("Ultimo_costo_ajustado")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Ultimo_costo_ajustado", Value)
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

End Class
