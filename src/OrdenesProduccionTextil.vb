' Holds the header of a textile production order in private fields and moves it to and from one
' row of the TBLORDENESPRODUCCIONTEXTIL table through a MyGeneration dOOdads entity. Callers fill
' the properties and then call InsertarEncabezado or ModificarEncabezado, while CargarEncabezado
' goes the other way and copies a stored row into the fields so the properties can be read. Each
' method creates its own entity object, so no database state carries over between calls; the
' private fields are the only shared state. The remaining methods look up orders by primary key,
' return DataTables for listings, or mark an order as annulled.
Imports System.data
Imports System.Data.Odbc

Public Class OrdenesProduccionTextil
#Region "Atributos encabezado de la orden de produccion"
    ''' <summary>
    ''' The fields are filled either by the property setters or by CargarEncabezado, and
    ''' InsertarEncabezado and ModificarEncabezado read them back. A field that is never set keeps
    ''' its .NET default: Nothing for strings, 0 for numbers, False for the Boolean and
    ''' DateTime.MinValue for dates. That default is what gets written.
    ''' </summary>
    Private _Numero As String
    Private _TipoOrden As String
    Private _Nit As String
    Private _Mes As String
    Private _FechaCreacion As DateTime
    Private _Fecha As DateTime
    Private _FechaEntrega As DateTime
    Private _Referencia As String
    Private _Bodega As String
    Private _Anulado As Boolean
    Private _Espera As Integer
    Private _Valor As Decimal
    Private _ClaveUsuario As String
    Private _Observaciones As String
    Private _SitioEntrega As String
    Private _Zona As String
    Private _ConsumoTela As Decimal
    Private _MetrosUtilizados As Decimal
    Private _Campaña As String
    Private _OrdenCompra As String
    ''' <summary>
    ''' The six pairs T1 to T6 map one to one onto entity columns with matching names. Nothing in
    ''' this class checks that a Codigo is present when its Consumo is non-zero, or the reverse.
    ''' </summary>
    Private _T1Codigo As String
    Private _T1Consumo As Decimal
    Private _T2Codigo As String
    Private _T2Consumo As Decimal
    Private _T3Codigo As String
    Private _T3Consumo As Decimal
    Private _T4Codigo As String
    Private _T4Consumo As Decimal
    Private _T5Codigo As String
    Private _T5Consumo As Decimal
    Private _T6Codigo As String
    Private _T6Consumo As Decimal
#End Region
#Region "Propiedades transacciones"
    ''' <summary>
    ''' Every property passes its value straight to or from its backing field with no validation.
    ''' Bad values only surface when the database rejects them on Save.
    ''' </summary>
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property
    Public Property TipoOrden() As String
        Get
            Return _TipoOrden
        End Get
        Set(ByVal value As String)
            _TipoOrden = value
        End Set
    End Property
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal value As String)
            _Mes = value
        End Set
    End Property
    Public Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As DateTime)
            _FechaCreacion = value
        End Set
    End Property
    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal value As DateTime)
            _Fecha = value
        End Set
    End Property
    Public Property FechaEntrega() As DateTime
        Get
            Return _FechaEntrega
        End Get
        Set(ByVal value As DateTime)
            _FechaEntrega = value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal value As String)
            _Bodega = value
        End Set
    End Property
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
        End Set
    End Property
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal value As Integer)
            _Espera = value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal value As String)
            _ClaveUsuario = value
        End Set
    End Property
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property
    Public Property SitioEntrega() As String
        Get
            Return _SitioEntrega
        End Get
        Set(ByVal value As String)
            _SitioEntrega = value
        End Set
    End Property
    Public Property ConsumoTela() As Decimal
        Get
            Return _ConsumoTela
        End Get
        Set(ByVal value As Decimal)
            _ConsumoTela = value
        End Set
    End Property
    Public Property MetrosUtilizados() As Decimal
        Get
            Return _MetrosUtilizados
        End Get
        Set(ByVal value As Decimal)
            _MetrosUtilizados = value
        End Set
    End Property
    Public Property Campaña() As String
        Get
            Return _Campaña
        End Get
        Set(ByVal value As String)
            _Campaña = value
        End Set
    End Property
    Public Property OrdenCompra() As String
        Get
            Return _OrdenCompra
        End Get
        Set(ByVal value As String)
            _OrdenCompra = value
        End Set
    End Property
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property
    Public Property T1Codigo() As String
        Get
            Return _T1Codigo
        End Get
        Set(ByVal value As String)
            _T1Codigo = value
        End Set
    End Property
    Public Property T1Consumo() As Decimal
        Get
            Return _T1Consumo
        End Get
        Set(ByVal value As Decimal)
            _T1Consumo = value
        End Set
    End Property
    Public Property T2Codigo() As String
        Get
            Return _T2Codigo
        End Get
        Set(ByVal value As String)
            _T2Codigo = value
        End Set
    End Property
    Public Property T2Consumo() As Decimal
        Get
            Return _T2Consumo
        End Get
        Set(ByVal value As Decimal)
            _T2Consumo = value
        End Set
    End Property
    Public Property T3Codigo() As String
        Get
            Return _T3Codigo
        End Get
        Set(ByVal value As String)
            _T3Codigo = value
        End Set
    End Property
    Public Property T3Consumo() As Decimal
        Get
            Return _T3Consumo
        End Get
        Set(ByVal value As Decimal)
            _T3Consumo = value
        End Set
    End Property
    Public Property T4Codigo() As String
        Get
            Return _T4Codigo
        End Get
        Set(ByVal value As String)
            _T4Codigo = value
        End Set
    End Property
    Public Property T4Consumo() As Decimal
        Get
            Return _T4Consumo
        End Get
        Set(ByVal value As Decimal)
            _T4Consumo = value
        End Set
    End Property

    Public Property T5Codigo() As String
        Get
            Return _T5Codigo
        End Get
        Set(ByVal value As String)
            _T5Codigo = value
        End Set
    End Property

    Public Property T5Consumo() As Decimal
        Get
            Return _T5Consumo
        End Get
        Set(ByVal value As Decimal)
            _T5Consumo = value
        End Set
    End Property
    Public Property T6Codigo() As String
        Get
            Return _T6Codigo
        End Get
        Set(ByVal value As String)
            _T6Codigo = value
        End Set
    End Property

    Public Property T6Consumo() As Decimal
        Get
            Return _T6Consumo
        End Get
        Set(ByVal value As Decimal)
            _T6Consumo = value
        End Set
    End Property
#End Region

#Region "Metodo que inserta el encabezado"
    ''' <summary>
    ''' Writes the fields as a new row. Numero is the value that LoadByPrimaryKey uses elsewhere, so
    ''' it acts as the key, and inserting a number already stored will be refused by the database
    ''' when Save runs. ValidarExistencia can be called first to detect this.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            ' AddNew has to come before the assignments so that they land on the freshly added row
            ' of the entity's in-memory table and not on some other current row.
            .AddNew()
            .Numero = _Numero
            .Tipoorden = _TipoOrden
            .Nit = _Nit
            .Mes = _Mes
            .Anulado = _Anulado
            .FECHACREACION = _FechaCreacion
            .Fecha = _Fecha
            .Fechaentrega = _FechaEntrega
            .Referencia = _Referencia
            .BODEGA = _Bodega
            .Anulado = _Anulado
            .Espera = _Espera
            .Valor = _Valor
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .SITIOENT = _SitioEntrega
            .ZONA = _Zona
            .Consumotela = _ConsumoTela
            .Metrosutilizados = _MetrosUtilizados
            .Campana = _Campaña
            .Ordencompra = _OrdenCompra
            .T1codigo = _T1Codigo
            .T1consumo = _T1Consumo
            .T2codigo = _T2Codigo
            .T2consumo = _T2Consumo
            .T3codigo = _T3Codigo
            .T3consumo = _T3Consumo
            .T4codigo = _T4Codigo
            .T4consumo = _T4Consumo
            .T5codigo = _T5Codigo
            .T5consumo = _T5Consumo
            .T6codigo = _T6Codigo
            .T6consumo = _T6Consumo
            ' Nothing reaches the database until Save, and every assignment above is only in
            ' memory until then.
            .Save()
        End With
    End Sub

#End Region

#Region "Metodo que modifica la orden de produccion encabezado"
    ''' <summary>
    ''' Selects the row by the Numero argument rather than the _Numero field, so the key column is
    ''' never rewritten. Every other column is overwritten from the fields. Any property the caller
    ''' did not set therefore writes its default, such as 0 or Nothing, over the stored value.
    ''' Calling CargarEncabezado first keeps the unchanged columns intact.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            .LoadByPrimaryKey(Numero)
            .Tipoorden = _TipoOrden
            .Nit = _Nit
            .Mes = _Mes
            .Anulado = _Anulado
            .FECHACREACION = _FechaCreacion
            .Fecha = _Fecha
            .Fechaentrega = _FechaEntrega
            .Referencia = _Referencia
            .BODEGA = _Bodega
            .Anulado = _Anulado
            .Espera = _Espera
            .Valor = _Valor
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .SITIOENT = _SitioEntrega
            .ZONA = _Zona
            .Consumotela = _ConsumoTela
            .Metrosutilizados = _MetrosUtilizados
            .Campana = _Campaña
            .Ordencompra = _OrdenCompra
            .T1codigo = _T1Codigo
            .T1consumo = _T1Consumo
            .T2codigo = _T2Codigo
            .T2consumo = _T2Consumo
            .T3codigo = _T3Codigo
            .T3consumo = _T3Consumo
            .T4codigo = _T4Codigo
            .T4consumo = _T4Consumo
            .T5codigo = _T5Codigo
            .T5consumo = _T5Consumo
            .T6codigo = _T6Codigo
            .T6consumo = _T6Consumo
            .Save()
        End With
    End Sub

#End Region

#Region "Metodo que elimina la orden de produccion encabezado y detalle"
    ''' <summary>
    ''' The argument is passed to LoadByPrimaryKey, so it must carry the order's key value. The
    ''' header row stays in the table and is only flagged through Anulado.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim TransOperaciones As New Transacciones
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        Dim Detalle As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        Dim Movimiento As New CapaDatos.TBLMOVIMIENTOS

        With Encabezado
            .LoadByPrimaryKey(Referencia)
            ' The entity column is assigned the integer 1, which Visual Basic converts to True for
            ' the Boolean Anulado.
            .Anulado = 1
            .Save()
        End With

        With Detalle
            .LoadAll()
        End With
    End Sub
#End Region

#Region "Metodo que valida si existe la orden de produccion por numero"
    ''' <summary>
    ''' Returns True when LoadByPrimaryKey finds a row. Because the lookup is by primary key,
    ''' RowCount can only be 0 or 1. For example, a stored number gives RowCount 1 and returns True,
    ''' and an unknown number gives 0 and returns False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
#End Region

#Region "Metodo que valida si existe la orden de confeccion por numero"
    ''' <summary>
    ''' Performs the same primary-key lookup against the same table as ValidarExistencia, so both
    ''' return the same answer for the same number.
    ''' </summary>
    Public Function ValidarExistenciaOrdenConfeccion(ByVal Numero As String) As Boolean
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
#End Region

#Region "Metodo que trae todas las ordenes de produccion"
    ''' <summary>
    ''' Loads every header row sorted by numero in descending order. DefaultView.ToTable copies the
    ''' rows into a new DataTable, so the caller's table does not depend on the entity created here.
    ''' </summary>
    Public Function ListarTodos() As System.Data.DataTable
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            ' The ordering string "numero" is passed to the query as text, so it has to match the
            ' column name in the database.
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            ' "AND" is the conjunction used to join Where parameters. This query has none, so it
            ' loads the whole table.
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
#End Region

#Region "Metodo que trae las ordenes de produccion por numero"
    ''' <summary>
    ''' Performs a substring search on numero rather than an exact match. For example, an argument
    ''' of "12" becomes the pattern "%12%", which matches stored numbers such as "120", "312" and
    ''' "12". Results are sorted in ascending order and returned as a detached DataTable copy.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As System.Data.DataTable
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            ' The argument is placed inside the % wildcards without escaping. Any % or _
            ' characters it contains therefore also act as LIKE wildcards.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            ' The Operator must be set to Like for the % characters to act as wildcards; with the
            ' default operator the pattern would be compared literally.
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
#End Region

#Region "Metodo que valida si existe la orden de produccion por numero cuando se crea el pedido"
    ''' <summary>
    ''' Uses the same key lookup and True/False rule as ValidarExistencia, with RowCount greater
    ''' than zero meaning the number is already taken.
    ''' </summary>
    Public Function ValidarExistenciaPedido(ByVal Numero As String) As Boolean
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
#End Region

#Region "Metodo que carga el encabezado de produccion"
    ''' <summary>
    ''' Copies every column of the row whose key equals Numero into the private fields, including
    ''' _Numero itself. After this call the properties reflect the stored order. A later
    ''' ModificarEncabezado then rewrites only the values the caller changed in between.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Encabezado As New CapaDatos.TBLORDENESPRODUCCIONTEXTIL
        With Encabezado
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _TipoOrden = .Tipoorden
            _Nit = .Nit
            _Mes = .Mes
            ' _Anulado is read from the entity before the date columns. Both reads of Anulado in
            ' this block return the same value from the same row, so the field ends up with the
            ' stored flag.
            _Anulado = .Anulado
            _FechaCreacion = .FECHACREACION
            _Fecha = .Fecha
            _FechaEntrega = .Fechaentrega
            _Referencia = .Referencia
            _Bodega = .BODEGA
            _Anulado = .Anulado
            _Espera = .Espera
            _Valor = .Valor
            _ClaveUsuario = .CLAVEUSUARIO
            _Observaciones = .OBSERVACIONES
            _SitioEntrega = .SITIOENT
            _Zona = .ZONA
            _ConsumoTela = .Consumotela
            _MetrosUtilizados = .Metrosutilizados
            _Campaña = .Campana
            _OrdenCompra = .Ordencompra
            _T1Codigo = .T1codigo
            _T1Consumo = .T1consumo
            _T2Codigo = .T2codigo
            _T2Consumo = .T2consumo
            _T3Codigo = .T3codigo
            _T3Consumo = .T3consumo
            _T4Codigo = .T4codigo
            _T4Consumo = .T4consumo
            _T5Codigo = .T5codigo
            _T5Consumo = .T5consumo
            _T6Codigo = .T6codigo
            _T6Consumo = .T6consumo
        End With
    End Sub
#End Region 
End Class
