''' <summary>
''' The TBLMOVIMIENTOS table.
''' </summary>
Public Class TBLMOVIMIENTOS
    Inherits SqlClientEntity

    Public Sub New()
        ' The key spans four columns. Their order (BODEGA, MES, CCOSTOS, REFERENCIA) is the same
        ' order in which LoadByPrimaryKey passes its arguments to LoadByKeys, so the two lists
        ' must change together.
        MyBase.New("TBLMOVIMIENTOS", Nothing, New String() {"BODEGA", "MES", "CCOSTOS", "REFERENCIA"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only MES is added to WhereColumns, so month is the single column that can be filtered
    ''' through Where.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property MES As WhereParameter = Add("MES")
    End Class

    ''' <summary>
    ''' All four key parts are Strings. The same REFERENCIA and BODEGA under another CCOSTOS or MES
    ''' forms a different key and therefore a different row.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal BODEGA As String, ByVal MES As String, ByVal CCOSTOS As String, ByVal REFERENCIA As String) As Boolean
        Return LoadByKeys(BODEGA, MES, CCOSTOS, REFERENCIA)
    End Function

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
    ''' COMPRAS, SALDOINICIAL, ENTRADASESPECIALES, VENTAS and SALIDASESPECIALES are the quantity
    ''' columns that feed the SALDO expression in the two query methods below. The VALOR columns
    ''' take no part in it.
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
    ''' The COSTO columns are stored values only. Neither query method uses them in its SALDO
    ''' calculation, although the SELECT * in CargarKardexSaldos returns them.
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

    Public Property ENTRADASESPECIALES() As Decimal
        Get
            Return GetColumn("ENTRADASESPECIALES")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("ENTRADASESPECIALES", Value)
        End Set
    End Property

    Public Property FECHAULTIMACOMPRA() As Date
        Get
            Return GetColumn("FECHAULTIMACOMPRA")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHAULTIMACOMPRA", Value)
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
    ''' RESERVASCLIENTE is a String while RESERVASINICIAL is a Decimal, so the two are not
    ''' interchangeable despite the shared prefix.
    ''' </summary>
    Public Property RESERVASCLIENTE() As String
        Get
            Return GetColumn("RESERVASCLIENTE")
        End Get
        Set(ByVal Value As String)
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

    ''' <summary>
    ''' The stock of one reference in one warehouse for a month, (SALDOINICIAL + COMPRAS +
    ''' ENTRADASESPECIALES) - (VENTAS + SALIDASESPECIALES) of its first kardex row; 0 when there is none.
    ''' </summary>
    Public Function CargarKardexSaldosPorBodegaB(ByVal Mes As String, ByVal Referencia As String, ByVal Bodega As String) As Decimal
        ' Mes, Referencia and Bodega fill {0}, {1} and {2} in that order, and swapping the
        ' arguments filters on the wrong columns. With SALDOINICIAL 100, COMPRAS 40,
        ' ENTRADASESPECIALES 10, VENTAS 30 and SALIDASESPECIALES 5, the query yields (100 + 40 +
        ' 10) - (30 + 5) = 115.
        Dim Saldo As Object = LoadFromRawSql("SELECT (SALDOINICIAL + COMPRAS + ENTRADASESPECIALES) - (VENTAS + SALIDASESPECIALES) AS SALDO FROM [TBLMOVIMIENTOS] WHERE MES = {0} AND REFERENCIA = {1} AND BODEGA = {2}", Mes, Referencia, Bodega)
        ' Because Nothing maps to 0, a month with no row for this reference and bodega reads the
        ' same as a zero stock. Any other result is converted with CDec.
        Return If(Saldo Is Nothing, 0D, CDec(Saldo))
    End Function

    ''' <summary>
    ''' The kardex rows of one reference for a month, one a warehouse and cost centre, each with its
    ''' stock in SALDO, computed as in CargarKardexSaldosPorBodegaB.
    ''' </summary>
    Public Function CargarKardexSaldos(ByVal Mes As String, ByVal Referencia As String) As DataTable
        ' Unlike the B variant, this query has no BODEGA filter, so each BODEGA and CCOSTOS
        ' combination gives its own row, sorted by BODEGA and then CCOSTOS (for example B1/01,
        ' B1/02, B2/01). SELECT * keeps every stored column next to the computed SALDO.
        LoadFromRawSql("SELECT *, (SALDOINICIAL + COMPRAS + ENTRADASESPECIALES) - (VENTAS + SALIDASESPECIALES) AS SALDO FROM [TBLMOVIMIENTOS] WHERE MES = {0} AND REFERENCIA = {1} ORDER BY BODEGA, CCOSTOS", Mes, Referencia)
        ' Callers receive the DataTable produced by DefaultView.ToTable after the load, not the
        ' entity itself.
        Return DefaultView.ToTable()
    End Function

End Class
