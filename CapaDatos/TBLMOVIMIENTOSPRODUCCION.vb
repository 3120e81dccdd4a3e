''' <summary>
''' The TBLMOVIMIENTOSPRODUCCION table.
''' </summary>
Public Class TBLMOVIMIENTOSPRODUCCION
    Inherits SqlClientEntity

    ''' <summary>
    ''' Nothing is passed where single-key tables like TBLMOVIMIENTOSCONTABLES pass a column name,
    ''' followed by a six-column key list; LoadByPrimaryKey's argument order BODEGA, MES, CCOSTOS,
    ''' REFERENCIA, LOTE, ROLLO must stay aligned with this array.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLMOVIMIENTOSPRODUCCION", Nothing, New String() {"BODEGA", "MES", "CCOSTOS", "REFERENCIA", "LOTE", "ROLLO"})
        ' Each new instance takes its connection string from Conectar.Conexion, as the other
        ' entities do.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The tracked filter exposes only MES, which is one part of the composite key, so a filter
    ''' built through Where can match many rows, for example every BODEGA, REFERENCIA and LOTE
    ''' combination sharing one MES value.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property MES As WhereParameter = Add("MES")
    End Class

    ''' <summary>
    ''' The six values are forwarded by position to LoadByKeys, so swapping two string arguments
    ''' such as LOTE and REFERENCIA still compiles but looks up a different key; ROLLO is the only
    ''' Integer among them.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal BODEGA As String, ByVal MES As String, ByVal CCOSTOS As String, ByVal REFERENCIA As String, ByVal LOTE As String, ByVal ROLLO As Integer) As Boolean
        Return LoadByKeys(BODEGA, MES, CCOSTOS, REFERENCIA, LOTE, ROLLO)
    End Function

    ''' <summary>
    ''' BODEGA is one of the six key columns; setting it on a loaded instance changes a key value
    ''' held by the entity.
    ''' </summary>
    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    Public Property CCOSTOS() As String
        Get
            Return GetColumn("CCOSTOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CCOSTOS", Value)
        End Set
    End Property

    ''' <summary>
    ''' COMPRAS and VALORCOMPRAS are independent columns and nothing here computes one from the
    ''' other; the same holds for VENTAS and VALORVENTAS.
    ''' </summary>
    Public Property COMPRAS() As Decimal
        Get
            Return GetColumn("COMPRAS")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COMPRAS", Value)
        End Set
    End Property

    ''' <summary>
    ''' COSTOINICIAL, COSTOINICIALAJUSTADO and COSTOINICIALAJUSTADOMES are stored separately, and
    ''' each setter writes only its own column, so keeping them consistent is left to callers.
    ''' </summary>
    Public Property COSTOINICIAL() As Decimal
        Get
            Return GetColumn("COSTOINICIAL")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTOINICIAL", Value)
        End Set
    End Property

    Public Property COSTOINICIALAJUSTADO() As Decimal
        Get
            Return GetColumn("COSTOINICIALAJUSTADO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTOINICIALAJUSTADO", Value)
        End Set
    End Property

    Public Property COSTOINICIALAJUSTADOMES() As Decimal
        Get
            Return GetColumn("COSTOINICIALAJUSTADOMES")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTOINICIALAJUSTADOMES", Value)
        End Set
    End Property

    ''' <summary>
    ''' COSTOPONDERADOFINAL and COSTOPONDERADOFINALAJUSTADO are likewise two unrelated columns as
    ''' far as this class is concerned; no value is derived here.
    ''' </summary>
    Public Property COSTOPONDERADOFINAL() As Decimal
        Get
            Return GetColumn("COSTOPONDERADOFINAL")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTOPONDERADOFINAL", Value)
        End Set
    End Property

    Public Property COSTOPONDERADOFINALAJUSTADO() As Decimal
        Get
            Return GetColumn("COSTOPONDERADOFINALAJUSTADO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("COSTOPONDERADOFINALAJUSTADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' ENTRADASESPECIALES, SALIDASESPECIALES and SALDOINICIAL are stored as given; this class
    ''' derives no balance from them.
    ''' </summary>
    Public Property ENTRADASESPECIALES() As Decimal
        Get
            Return GetColumn("ENTRADASESPECIALES")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("ENTRADASESPECIALES", Value)
        End Set
    End Property

    ''' <summary>
    ''' FECHAULTIMACOMPRA, PROVEEDORULTIMACOMPRA and VALORULTIMACOMPRA are written by three separate
    ''' setters; the class never updates them together.
    ''' </summary>
    Public Property FECHAULTIMACOMPRA() As Date
        Get
            Return GetColumn("FECHAULTIMACOMPRA")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHAULTIMACOMPRA", Value)
        End Set
    End Property

    Public Property LOTE() As String
        Get
            Return GetColumn("LOTE")
        End Get
        Set(ByVal Value As String)
            SetColumn("LOTE", Value)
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

    Public Property PROVEEDORULTIMACOMPRA() As String
        Get
            Return GetColumn("PROVEEDORULTIMACOMPRA")
        End Get
        Set(ByVal Value As String)
            SetColumn("PROVEEDORULTIMACOMPRA", Value)
        End Set
    End Property

    Public Property REFERENCIA() As String
        Get
            Return GetColumn("REFERENCIA")
        End Get
        Set(ByVal Value As String)
            SetColumn("REFERENCIA", Value)
        End Set
    End Property

    ''' <summary>
    ''' RESERVASCLIENTE and RESERVASINICIAL are plain Decimal columns with no range check in this
    ''' class.
    ''' </summary>
    Public Property RESERVASCLIENTE() As Decimal
        Get
            Return GetColumn("RESERVASCLIENTE")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RESERVASCLIENTE", Value)
        End Set
    End Property

    Public Property RESERVASINICIAL() As Decimal
        Get
            Return GetColumn("RESERVASINICIAL")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("RESERVASINICIAL", Value)
        End Set
    End Property

    ''' <summary>
    ''' ROLLO is the only Integer key column; the getter converts the stored value to Integer on
    ''' return.
    ''' </summary>
    Public Property ROLLO() As Integer
        Get
            Return GetColumn("ROLLO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ROLLO", Value)
        End Set
    End Property

    Public Property SALDOINICIAL() As Decimal
        Get
            Return GetColumn("SALDOINICIAL")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("SALDOINICIAL", Value)
        End Set
    End Property

    Public Property SALIDASESPECIALES() As Decimal
        Get
            Return GetColumn("SALIDASESPECIALES")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("SALIDASESPECIALES", Value)
        End Set
    End Property

    Public Property VALORCOMPRAS() As Decimal
        Get
            Return GetColumn("VALORCOMPRAS")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALORCOMPRAS", Value)
        End Set
    End Property

    Public Property VALORULTIMACOMPRA() As Decimal
        Get
            Return GetColumn("VALORULTIMACOMPRA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALORULTIMACOMPRA", Value)
        End Set
    End Property

    Public Property VALORVENTAS() As Decimal
        Get
            Return GetColumn("VALORVENTAS")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VALORVENTAS", Value)
        End Set
    End Property

    Public Property VENTAS() As Decimal
        Get
            Return GetColumn("VENTAS")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("VENTAS", Value)
        End Set
    End Property

End Class
