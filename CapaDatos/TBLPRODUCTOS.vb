''' <summary>
''' The TBLPRODUCTOS table.
''' </summary>
Public Class TBLPRODUCTOS
    Inherits SqlClientEntity

    Public Sub New()
        ' REFERENCIA is the only key column, and the second base argument is Nothing.
        MyBase.New("TBLPRODUCTOS", Nothing, New String() {"REFERENCIA"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' One WhereColumns per instance, so a NOMBRE or REFERENCIA filter set here does not reach
    ''' other product objects.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Only NOMBRE and REFERENCIA can be filtered through Where. The supplier reference is
        ''' searched through ListarProductosPorReferencia instead.
        ''' </summary>
        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
        Public ReadOnly Property REFERENCIA As WhereParameter = Add("REFERENCIA")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' These constants are spelled in mixed case ("Nombre", "Referencia"), while the properties
        ''' and Where use the upper-case names.
        ''' </summary>
        Public Const Nombre As String = "Nombre"
        Public Const Referencia As String = "Referencia"
    End Class

    Public Function LoadByPrimaryKey(ByVal REFERENCIA As String) As Boolean
        ' The REFERENCIA text is passed as the value for the single key column.
        Return LoadByKeys(REFERENCIA)
    End Function

    Public Property BODEGA() As String
        Get
            Return GetColumn("BODEGA")
        End Get
        Set(ByVal Value As String)
            SetColumn("BODEGA", Value)
        End Set
    End Property

    Public Property BORDADO() As String
        Get
            Return GetColumn("BORDADO")
        End Get
        Set(ByVal Value As String)
            SetColumn("BORDADO", Value)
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

    Public Property CODIGOBARRAS() As String
        Get
            Return GetColumn("CODIGOBARRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGOBARRAS", Value)
        End Set
    End Property

    Public Property COLECCION() As String
        Get
            Return GetColumn("COLECCION")
        End Get
        Set(ByVal Value As String)
            SetColumn("COLECCION", Value)
        End Set
    End Property

    Public Property COLOR() As String
        Get
            Return GetColumn("COLOR")
        End Get
        Set(ByVal Value As String)
            SetColumn("COLOR", Value)
        End Set
    End Property

    Public Property DEPARTAMENTO() As String
        Get
            Return GetColumn("DEPARTAMENTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("DEPARTAMENTO", Value)
        End Set
    End Property

    Public Property DIBUJOPLANO() As String
        Get
            Return GetColumn("DIBUJOPLANO")
        End Get
        Set(ByVal Value As String)
            SetColumn("DIBUJOPLANO", Value)
        End Set
    End Property

    ''' <summary>
    ''' ENSAMBLADO, PONDERADO, TIPO and TIPOCOSTEO are Integer columns. Their values pass through
    ''' unchanged, with no range check in the setters.
    ''' </summary>
    Public Property ENSAMBLADO() As Integer
        Get
            Return GetColumn("ENSAMBLADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("ENSAMBLADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' EQUIVALENCIABASE and FACTOR are Decimal columns that are stored and read as given. No
    ''' property in this class computes one from another.
    ''' </summary>
    Public Property EQUIVALENCIABASE() As Decimal
        Get
            Return GetColumn("EQUIVALENCIABASE")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("EQUIVALENCIABASE", Value)
        End Set
    End Property

    Public Property ESTAMPADO() As String
        Get
            Return GetColumn("ESTAMPADO")
        End Get
        Set(ByVal Value As String)
            SetColumn("ESTAMPADO", Value)
        End Set
    End Property

    Public Property FACTOR() As Decimal
        Get
            Return GetColumn("FACTOR")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("FACTOR", Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the value from GetColumn to Date by Visual Basic's implicit conversion.
    ''' </summary>
    Public Property FECHAPBV() As Date
        Get
            Return GetColumn("FECHAPBV")
        End Get
        Set(ByVal Value As Date)
            SetColumn("FECHAPBV", Value)
        End Set
    End Property

    Public Property FORNITURA() As String
        Get
            Return GetColumn("FORNITURA")
        End Get
        Set(ByVal Value As String)
            SetColumn("FORNITURA", Value)
        End Set
    End Property

    Public Property FOTO() As String
        Get
            Return GetColumn("FOTO")
        End Get
        Set(ByVal Value As String)
            SetColumn("FOTO", Value)
        End Set
    End Property

    Public Property GRUPO() As String
        Get
            Return GetColumn("GRUPO")
        End Get
        Set(ByVal Value As String)
            SetColumn("GRUPO", Value)
        End Set
    End Property

    Public Property HILO() As String
        Get
            Return GetColumn("HILO")
        End Get
        Set(ByVal Value As String)
            SetColumn("HILO", Value)
        End Set
    End Property

    Public Property LINEA() As String
        Get
            Return GetColumn("LINEA")
        End Get
        Set(ByVal Value As String)
            SetColumn("LINEA", Value)
        End Set
    End Property

    Public Property NOMBRE() As String
        Get
            Return GetColumn("NOMBRE")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE", Value)
        End Set
    End Property

    Public Property NORMAIFI() As String
        Get
            Return GetColumn("NORMAIFI")
        End Get
        Set(ByVal Value As String)
            SetColumn("NORMAIFI", Value)
        End Set
    End Property

    Public Property NUEVOPBV() As Decimal
        Get
            Return GetColumn("NUEVOPBV")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("NUEVOPBV", Value)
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

    Public Property PONDERADO() As Integer
        Get
            Return GetColumn("PONDERADO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("PONDERADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' PRECIOBASE and the three PRECIOVENTA columns are independent Decimals. Setting PRECIOBASE
    ''' does not recompute any sale price.
    ''' </summary>
    Public Property PRECIOBASE() As Decimal
        Get
            Return GetColumn("PRECIOBASE")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PRECIOBASE", Value)
        End Set
    End Property

    Public Property PRECIOVENTA1() As Decimal
        Get
            Return GetColumn("PRECIOVENTA1")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PRECIOVENTA1", Value)
        End Set
    End Property

    Public Property PRECIOVENTA2() As Decimal
        Get
            Return GetColumn("PRECIOVENTA2")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PRECIOVENTA2", Value)
        End Set
    End Property

    Public Property PRECIOVENTA3() As Decimal
        Get
            Return GetColumn("PRECIOVENTA3")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PRECIOVENTA3", Value)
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

    Public Property REFERENCIABASE() As String
        Get
            Return GetColumn("REFERENCIABASE")
        End Get
        Set(ByVal Value As String)
            SetColumn("REFERENCIABASE", Value)
        End Set
    End Property

    Public Property REFERENCIAPROVEEDOR() As String
        Get
            Return GetColumn("REFERENCIAPROVEEDOR")
        End Get
        Set(ByVal Value As String)
            SetColumn("REFERENCIAPROVEEDOR", Value)
        End Set
    End Property

    Public Property SKU() As String
        Get
            Return GetColumn("SKU")
        End Get
        Set(ByVal Value As String)
            SetColumn("SKU", Value)
        End Set
    End Property

    ''' <summary>
    ''' STOCKMAXIMO and STOCKMINIMO are Decimal, so stock limits can hold fractions. Neither setter
    ''' compares the two, so each writes its value as given.
    ''' </summary>
    Public Property STOCKMAXIMO() As Decimal
        Get
            Return GetColumn("STOCKMAXIMO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("STOCKMAXIMO", Value)
        End Set
    End Property

    Public Property STOCKMINIMO() As Decimal
        Get
            Return GetColumn("STOCKMINIMO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("STOCKMINIMO", Value)
        End Set
    End Property

    Public Property SUBGRUPO() As String
        Get
            Return GetColumn("SUBGRUPO")
        End Get
        Set(ByVal Value As String)
            SetColumn("SUBGRUPO", Value)
        End Set
    End Property

    Public Property TALLAS() As String
        Get
            Return GetColumn("TALLAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("TALLAS", Value)
        End Set
    End Property

    Public Property TIPO() As Integer
        Get
            Return GetColumn("TIPO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TIPO", Value)
        End Set
    End Property

    Public Property TIPOCOSTEO() As Integer
        Get
            Return GetColumn("TIPOCOSTEO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TIPOCOSTEO", Value)
        End Set
    End Property

    Public Property UBICACION() As String
        Get
            Return GetColumn("UBICACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("UBICACION", Value)
        End Set
    End Property

    Public Property UNIDADMEDIDA() As String
        Get
            Return GetColumn("UNIDADMEDIDA")
        End Get
        Set(ByVal Value As String)
            SetColumn("UNIDADMEDIDA", Value)
        End Set
    End Property

    ''' <summary>
    ''' The products whose supplier reference (REFERENCIAPROVEEDOR) contains the text, in reference
    ''' order, at most 1000 like the other product searches.
    ''' </summary>
    Public Function ListarProductosPorReferencia(ByVal Referencia As String) As DataTable
        ' The text is wrapped in % on both sides to make a contains match: "AB" becomes "%AB%". If
        ' Referencia is Nothing, the concatenation yields "%%", which matches every non-null
        ' REFERENCIAPROVEEDOR. A % or _ typed by the user acts as a LIKE wildcard rather than a
        ' literal. TOP 1000 takes effect after ORDER BY, so the rows returned are the first 1000
        ' matches by REFERENCIA.
        LoadFromRawSql("SELECT TOP 1000 * FROM [TBLPRODUCTOS] WHERE REFERENCIAPROVEEDOR LIKE {0} ORDER BY REFERENCIA", "%" & Referencia & "%")
        ' The rows loaded by the raw query are returned as a DataTable built from DefaultView.
        Return DefaultView.ToTable()
    End Function

    ''' <summary>
    ''' One page of the products whose reference contains Codigo, in reference order: the
    ''' TamañoPagina rows that follow the first IntSkip.
    ''' </summary>
    Public Function ListarPaginarPorReferencia(ByVal IntSkip As Integer, ByVal TamañoPagina As Integer, ByVal Codigo As String) As DataTable
        ' The arguments fill {0}, {1} and {2} in order: pattern, rows to skip, page size. With
        ' IntSkip 20 and TamañoPagina 10, the query returns the 21st through 30th matching rows in
        ' REFERENCIA order. The ORDER BY is required, because SQL Server accepts OFFSET and FETCH
        ' only with an ORDER BY. As in the supplier-reference search, Codigo as Nothing gives "%%"
        ' and wildcard characters in Codigo are not escaped.
        LoadFromRawSql("SELECT * FROM [TBLPRODUCTOS] WHERE REFERENCIA LIKE {0} ORDER BY REFERENCIA OFFSET {1} ROWS FETCH NEXT {2} ROWS ONLY", "%" & Codigo & "%", IntSkip, TamañoPagina)
        ' As with the other product search, the page is returned as a table built from
        ' DefaultView.
        Return DefaultView.ToTable()
    End Function

    ''' <summary>How many products there are: the count that ListarPaginarPorReferencia pages through.</summary>
    Public Function TotalRegistros() As Integer
        ' The count has no WHERE clause, so it covers every row of TBLPRODUCTOS whatever Codigo a
        ' page query uses. The result of LoadFromRawSql is turned into an Integer with CInt.
        Return CInt(LoadFromRawSql("SELECT COUNT(*) FROM [TBLPRODUCTOS]"))
    End Function

End Class
