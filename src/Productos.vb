' Holds one product record in private fields behind plain properties, and moves it to and from the
' product table through a dOOdads entity, TBLPRODUCTOS. A caller either sets the properties and
' then calls Insertar or Modificar, or calls CargarProducto to fill the fields from the stored row
' and then reads the properties. Each method builds its own entity, so the only state shared
' between calls is the set of fields in this instance. The list methods return DataTables, most of
' them filtered with LIKE patterns and capped at 1000 rows. Paging, row counting and stock
' movement queries are handed on to methods of the data-layer entities.
Imports CapaDatos
Imports System.Data
Imports MyGeneration.dOOdads
Public Class Productos
    ''' <summary>
    ''' Backing fields for one product. The property setters or CargarProducto write them, and
    ''' Insertar and Modificar read them, copying them column by column into the entity.
    ''' </summary>
    Private _Referencia As String
    Private _Nombre As String
    Private _Tipo As Integer
    Private _SubGrupo As String
    Private _UnidadMedida As String
    Private _ReferenciaProveedor As String
    Private _StockMaximo As Decimal
    Private _StockMinimo As Decimal
    Private _PrecioBase As Decimal
    Private _PrecioVenta1 As Decimal
    Private _PrecioVenta2 As Decimal
    Private _PrecioVenta3 As Decimal
    Private _Ubicacion As String
    Private _NuevoPbv As Decimal
    Private _FechaPbv As Date
    Private _Grupo As String
    Private _Departamento As String
    Private _Ccostos As String
    Private _ReferenciaBase As String
    Private _EquivalenciaBase As Decimal
    Private _NormaIfi As String
    Private _CodigoBarras As String
    Private _Bodega As String
    Private _Ensamblado As Integer
    Private _TipoCosteo As Integer
    Private _Factor As Decimal
    Private _Color As String
    Private _SKU As String
    Private _Coleccion As String
    Private _Tallas As String
    Private _Estampado As String
    Private _Fornitura As String
    Private _Bordado As String
    Private _Hilo As String
    Private _Foto As String
    Private _DibujoPlano As String
    Private _Observaciones As String
    Private _Linea As String
    Private _Ponderado As Integer
    ''' <summary>
    ''' Insertar uses this value as the key of the new row. Modificar, Eliminar and
    ''' ValidarExistencia ignore it and take the key as a parameter instead.
    ''' </summary>
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    Public Property Tipo() As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As Integer)
            _Tipo = Value
        End Set
    End Property
    Public Property SubGrupo() As String
        Get
            Return _SubGrupo
        End Get
        Set(ByVal Value As String)
            _SubGrupo = Value
        End Set
    End Property
    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property
    Public Property ReferenciaProveedor() As String
        Get
            Return _ReferenciaProveedor
        End Get
        Set(ByVal Value As String)
            _ReferenciaProveedor = Value
        End Set
    End Property
    Public Property StockMaximo() As Decimal
        Get
            Return _StockMaximo
        End Get
        Set(ByVal Value As Decimal)
            _StockMaximo = Value
        End Set
    End Property
    Public Property StockMinimo() As Decimal
        Get
            Return _StockMinimo
        End Get
        Set(ByVal Value As Decimal)
            _StockMinimo = Value
        End Set
    End Property
    Public Property PrecioBase() As Decimal
        Get
            Return _PrecioBase
        End Get
        Set(ByVal Value As Decimal)
            _PrecioBase = Value
        End Set
    End Property
    Public Property PrecioVenta1() As Decimal
        Get
            Return _PrecioVenta1
        End Get
        Set(ByVal Value As Decimal)
            _PrecioVenta1 = Value
        End Set
    End Property
    Public Property PrecioVenta2() As Decimal
        Get
            Return _PrecioVenta2
        End Get
        Set(ByVal Value As Decimal)
            _PrecioVenta2 = Value
        End Set
    End Property
    Public Property PrecioVenta3() As Decimal
        Get
            Return _PrecioVenta3
        End Get
        Set(ByVal Value As Decimal)
            _PrecioVenta3 = Value
        End Set
    End Property
    Public Property Ubicacion() As String
        Get
            Return _Ubicacion
        End Get
        Set(ByVal Value As String)
            _Ubicacion = Value
        End Set
    End Property
    Public Property NuevoPbv() As Decimal
        Get
            Return _NuevoPbv
        End Get
        Set(ByVal Value As Decimal)
            _NuevoPbv = Value
        End Set
    End Property
    ''' <summary>
    ''' FechaNuevoPbv is the public name for the _FechaPbv field, which is written to and read from
    ''' the FECHAPBV column.
    ''' </summary>
    Public Property FechaNuevoPbv() As Date
        Get
            Return _FechaPbv
        End Get
        Set(ByVal Value As Date)
            _FechaPbv = Value
        End Set
    End Property
    Public Property Grupo() As String
        Get
            Return _Grupo
        End Get
        Set(ByVal Value As String)
            _Grupo = Value
        End Set
    End Property
    Public Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(ByVal Value As String)
            _Departamento = Value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property
    Public Property ReferenciaBase() As String
        Get
            Return _ReferenciaBase
        End Get
        Set(ByVal Value As String)
            _ReferenciaBase = Value
        End Set
    End Property
    ''' <summary>
    ''' EquivalenciBase is the public name for _EquivalenciaBase, which is stored in the
    ''' EQUIVALENCIABASE column.
    ''' </summary>
    Public Property EquivalenciBase() As Decimal
        Get
            Return _EquivalenciaBase
        End Get
        Set(ByVal Value As Decimal)
            _EquivalenciaBase = Value
        End Set
    End Property
    ''' <summary>
    ''' CargarProducto fills this value from the NORMAIFI column, but neither Insertar nor Modificar
    ''' writes it back.
    ''' </summary>
    Public Property NormaIfi() As String
        Get
            Return _NormaIfi
        End Get
        Set(ByVal Value As String)
            _NormaIfi = Value
        End Set
    End Property
    Public Property CodigoBarras() As String
        Get
            Return _CodigoBarras
        End Get
        Set(ByVal Value As String)
            _CodigoBarras = Value
        End Set
    End Property
    ''' <summary>
    ''' CargarProducto fills this value from the BODEGA column, but neither Insertar nor Modificar
    ''' writes it back.
    ''' </summary>
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property
    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal Value As Integer)
            _Ensamblado = Value
        End Set
    End Property
    Public Property TipoCosteo() As Integer
        Get
            Return _TipoCosteo
        End Get
        Set(ByVal Value As Integer)
            _TipoCosteo = Value
        End Set
    End Property
    Public Property Factor() As Decimal
        Get
            Return _Factor
        End Get
        Set(ByVal Value As Decimal)
            _Factor = Value
        End Set
    End Property
    Public Property Color() As String
        Get
            Return _Color
        End Get
        Set(ByVal Value As String)
            _Color = Value
        End Set
    End Property
    Public Property SKU() As String
        Get
            Return _SKU
        End Get
        Set(ByVal Value As String)
            _SKU = Value
        End Set
    End Property
    Public Property Coleccion() As String
        Get
            Return _Coleccion
        End Get
        Set(ByVal Value As String)
            _Coleccion = Value
        End Set
    End Property
    Public Property Tallas() As String
        Get
            Return _Tallas
        End Get
        Set(ByVal Value As String)
            _Tallas = Value
        End Set
    End Property
    Public Property Estampado() As String
        Get
            Return _Estampado
        End Get
        Set(ByVal Value As String)
            _Estampado = Value
        End Set
    End Property
    Public Property Fornitura() As String
        Get
            Return _Fornitura
        End Get
        Set(ByVal Value As String)
            _Fornitura = Value
        End Set
    End Property
    Public Property Bordado() As String
        Get
            Return _Bordado
        End Get
        Set(ByVal Value As String)
            _Bordado = Value
        End Set
    End Property
    Public Property Hilo() As String
        Get
            Return _Hilo
        End Get
        Set(ByVal Value As String)
            _Hilo = Value
        End Set
    End Property
    Public Property Foto() As String
        Get
            Return _Foto
        End Get
        Set(ByVal Value As String)
            _Foto = Value
        End Set
    End Property
    Public Property DibujoPlano() As String
        Get
            Return _DibujoPlano
        End Get
        Set(ByVal Value As String)
            _DibujoPlano = Value
        End Set
    End Property
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property
    Public Property Linea() As String
        Get
            Return _Linea
        End Get
        Set(ByVal Value As String)
            _Linea = Value
        End Set
    End Property
    Public Property Ponderado() As Integer
        Get
            Return _Ponderado
        End Get
        Set(ByVal Value As Integer)
            _Ponderado = Value
        End Set
    End Property
    ''' <summary>
    ''' AddNew creates a new entity row and the fields are copied into it, then Save writes it to
    ''' the database. The key comes from the Referencia property, so it needs a value before the
    ''' call; ValidarExistencia can check first whether that key is already taken.
    ''' </summary>
    Public Sub Insertar()
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            .AddNew()
            .REFERENCIA = _Referencia
            .NOMBRE = _Nombre
            .TIPO = _Tipo
            .SUBGRUPO = _SubGrupo
            .UNIDADMEDIDA = _UnidadMedida
            .REFERENCIAPROVEEDOR = _ReferenciaProveedor
            .STOCKMINIMO = _StockMinimo
            .STOCKMAXIMO = _StockMaximo
            .PRECIOBASE = _PrecioBase
            .PRECIOVENTA1 = _PrecioVenta1
            .PRECIOVENTA2 = _PrecioVenta2
            .PRECIOVENTA3 = _PrecioVenta3
            .UBICACION = _Ubicacion
            .NUEVOPBV = _NuevoPbv
            .FECHAPBV = _FechaPbv
            .GRUPO = _Grupo
            .DEPARTAMENTO = _Departamento
            .CCOSTOS = _Ccostos
            .REFERENCIABASE = _ReferenciaBase
            .EQUIVALENCIABASE = _EquivalenciaBase
            ' NORMAIFI and BODEGA are not among the columns assigned in this block.
            .CODIGOBARRAS = _CodigoBarras
            .ENSAMBLADO = _Ensamblado
            .TIPOCOSTEO = _TipoCosteo
            .FACTOR = _Factor
            .COLOR = _Color
            .SKU = _SKU
            .COLECCION = _Coleccion
            .TALLAS = _Tallas
            .ESTAMPADO = _Estampado
            .FORNITURA = _Fornitura
            .BORDADO = _Bordado
            .HILO = _Hilo
            .FOTO = _Foto
            .DIBUJOPLANO = _DibujoPlano
            .OBSERVACIONES = _Observaciones
            .LINEA = _Linea
            .PONDERADO = _Ponderado
            ' Nothing reaches the database until Save runs. The entity is local and is dropped
            ' when the method returns.
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Loads the existing row by the key passed in, overwrites each column assigned below with the
    ''' current field values, and saves. REFERENCIA is not assigned, so the parameter, not the
    ''' Referencia property, decides which row changes, and the key itself cannot be changed through
    ''' this method.
    ''' </summary>
    Public Sub Modificar(ByVal Referencia As String)
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            .LoadByPrimaryKey(Referencia)
            .NOMBRE = _Nombre
            .TIPO = _Tipo
            .SUBGRUPO = _SubGrupo
            .UNIDADMEDIDA = _UnidadMedida
            .REFERENCIAPROVEEDOR = _ReferenciaProveedor
            .STOCKMINIMO = _StockMinimo
            .STOCKMAXIMO = _StockMaximo
            .PRECIOBASE = _PrecioBase
            .PRECIOVENTA1 = _PrecioVenta1
            .PRECIOVENTA2 = _PrecioVenta2
            .PRECIOVENTA3 = _PrecioVenta3
            .UBICACION = _Ubicacion
            .NUEVOPBV = _NuevoPbv
            .FECHAPBV = _FechaPbv
            .GRUPO = _Grupo
            .DEPARTAMENTO = _Departamento
            .CCOSTOS = _Ccostos
            .REFERENCIABASE = _ReferenciaBase
            .EQUIVALENCIABASE = _EquivalenciaBase
            .CODIGOBARRAS = _CodigoBarras
            .ENSAMBLADO = _Ensamblado
            .TIPOCOSTEO = _TipoCosteo
            .FACTOR = _Factor
            .COLOR = _Color
            .SKU = _SKU
            .COLECCION = _Coleccion
            .TALLAS = _Tallas
            .ESTAMPADO = _Estampado
            .FORNITURA = _Fornitura
            .BORDADO = _Bordado
            .HILO = _Hilo
            .FOTO = _Foto
            .DIBUJOPLANO = _DibujoPlano
            .OBSERVACIONES = _Observaciones
            .LINEA = _Linea
            .PONDERADO = _Ponderado
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Loads the row by key and marks it for deletion; only the following Save issues the delete,
    ''' so without it the mark would stay in memory.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            .LoadByPrimaryKey(Referencia)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Reports whether a row with this key exists by loading it and checking RowCount. For an
    ''' unknown key nothing loads, RowCount is 0 and the result is False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Referencia As String) As Boolean
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            .LoadByPrimaryKey(Referencia)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
    ''' <summary>
    ''' Returns every product in ascending reference order, with no row cap, as a new DataTable
    ''' built from the entity's default view through ToTable.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            .Query.AddOrderBy(TBLPRODUCTOS.ColumnNames.Referencia, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorReferencia(ByVal Referencia As String) As DataTable
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            ' The text is wrapped in % so that LIKE matches it anywhere in the reference. For
            ' example, "AB" becomes "%AB%" and matches both "AB01" and "XAB". Any % or _ the
            ' caller passes also acts as a wildcard.
            .Where.REFERENCIA.Value = "%" & Referencia & "%"
            .Where.REFERENCIA.Operator = WhereParameter.Operand.Like
            ' At most 1000 rows come back, and they are taken in ascending reference order.
            .Query.Top = 1000
            .Query.AddOrderBy(TBLPRODUCTOS.ColumnNames.Referencia, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Passes the text straight to the entity's ListarProductosPorReferencia, which does the
    ''' filtering and ordering.
    ''' </summary>
    Public Function ListarPorReferenciaProveedor(ByVal Referencia As String) As DataTable
        Dim Objeto As New TBLPRODUCTOS
        Return Objeto.ListarProductosPorReferencia(Referencia)
    End Function
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            ' Uses the same pattern as ListarPorReferencia but on NOMBRE. For example, "lin"
            ' becomes "%lin%" and matches the text anywhere in the name. Results are capped at
            ' 1000 and sorted by name.
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.Top = 1000
            .Query.AddOrderBy(TBLPRODUCTOS.ColumnNames.Nombre, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            ' Only a trailing % is added, which makes this a prefix search: "A" becomes "A%" and
            ' matches only names that start with A. The 1000-row cap and the name ordering are the
            ' same as in ListarPorNombre.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.Top = 1000
            .Query.AddOrderBy(TBLPRODUCTOS.ColumnNames.Nombre, WhereParameter.Dir.ASC)
            .Query.Load()
            ' Returns the default view's underlying Table itself, not a new copy built with
            ' ToTable as the other list methods do.
            Return .DefaultView.Table
        End With
    End Function
    ''' <summary>
    ''' Fills every field, including _NormaIfi and _Bodega, from the row whose REFERENCIA equals the
    ''' argument exactly. Afterwards the properties can be read, or the instance edited and passed
    ''' to Modificar. Unlike Modificar and Eliminar, it builds an equality filter instead of calling
    ''' LoadByPrimaryKey.
    ''' </summary>
    Public Sub CargarProducto(ByVal Referencia As String)
        Dim Objeto As New TBLPRODUCTOS
        With Objeto
            .Where.REFERENCIA.Value = Referencia
            .Where.REFERENCIA.Operator = WhereParameter.Operand.Equal
            .Query.Load()
            ' Each value is read from the entity's current row after the load.
            _Referencia = .REFERENCIA
            _Nombre = .NOMBRE
            _Tipo = .TIPO
            _SubGrupo = .SUBGRUPO
            _UnidadMedida = .UNIDADMEDIDA
            _ReferenciaProveedor = .REFERENCIAPROVEEDOR
            _StockMinimo = .STOCKMINIMO
            _StockMaximo = .STOCKMAXIMO
            _PrecioBase = .PRECIOBASE
            _PrecioVenta1 = .PRECIOVENTA1
            _PrecioVenta2 = .PRECIOVENTA2
            _PrecioVenta3 = .PRECIOVENTA3
            _Ubicacion = .UBICACION
            _NuevoPbv = .NUEVOPBV
            _FechaPbv = .FECHAPBV
            _Grupo = .GRUPO
            _Departamento = .DEPARTAMENTO
            _Ccostos = .CCOSTOS
            _ReferenciaBase = .REFERENCIABASE
            _EquivalenciaBase = .EQUIVALENCIABASE
            _NormaIfi = .NORMAIFI
            _CodigoBarras = .CODIGOBARRAS
            _Bodega = .BODEGA
            _Ensamblado = .ENSAMBLADO
            _TipoCosteo = .TIPOCOSTEO
            _Factor = .FACTOR
            _Color = .COLOR
            _SKU = .SKU
            _Coleccion = .COLECCION
            _Tallas = .TALLAS
            _Estampado = .ESTAMPADO
            _Fornitura = .FORNITURA
            _Bordado = .BORDADO
            _Hilo = .HILO
            _Foto = .FOTO
            _DibujoPlano = .DIBUJOPLANO
            _Observaciones = .OBSERVACIONES
            _Linea = .LINEA
            _Ponderado = .PONDERADO
        End With
    End Sub
    ''' <summary>
    ''' Delegates to the movements entity's CargarKardexSaldos with the month and reference
    ''' unchanged. The product fields of this instance take no part.
    ''' </summary>
    Public Function CargarMovimiento(ByVal Mes As String, ByVal Referencia As String) As DataTable
        Dim Objeto As New TBLMOVIMIENTOS
        Return Objeto.CargarKardexSaldos(Mes, Referencia)
    End Function
    'Listar Paginar
    Public Function ListarPaginarPorReferencia(ByVal IntSkip As Integer, ByVal TamañoPagina As Integer, ByVal Codigo As String) As DataTable
        ' IntSkip, TamañoPagina and Codigo pass unchanged to the entity method of the same name,
        ' which does the skipping and the page sizing.
        Dim Objeto As New TBLPRODUCTOS
        Return Objeto.ListarPaginarPorReferencia(IntSkip, TamañoPagina, Codigo)
    End Function

    'Traer Total Registros
    Public Function TotalRegistros() As Integer
        Dim Valor As Integer
        Dim Objeto As New TBLPRODUCTOS
        ' The count comes from the entity's TotalRegistros and is returned as is. Alongside
        ' ListarPaginarPorReferencia, it gives a caller the total needed to size its pages.
        Valor = Objeto.TotalRegistros()
        Return Valor
    End Function
End Class
