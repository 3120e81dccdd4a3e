' Holds one invoice detail line in private fields and copies it to and from the
' TBLDETALLESFACTURAS table through dOOdads entity objects. CargarDetalle, InsertarDetalle and
' Modificar move the same twenty-four columns, and CargarDetalles returns all lines of one invoice
' number. Deletion is deferred: ids are queued by AgregarDetalleEliminar, and Eliminar later
' handles each one by reading the line and its invoice header, writing a movement history entry,
' taking the quantity back out of the kardex sales total and deleting the row. Unlike the
' field-based insert and update paths, Eliminar reads everything from the loaded rows and leaves
' this instance's fields unchanged.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesFacturas

    ''' <summary>
    ''' Filled only by CargarDetalle or the Id setter; InsertarDetalle does not store the key it
    ''' returns here.
    ''' </summary>
    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _TarifaIva As Decimal
    Private _NumeroRemision As String
    Private _Ensamblado As Integer
    Private _DetalleEnsamblado As Integer
    Private _Anulado As Integer
    Private _NumeroPedido As String
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Serie As String
    Private _Dolares As Decimal
    Private _CodigoProd As String
    Private _PlanProd As String
    Private _DescripcionDos As String
    Private _Costo As Decimal
    Private _Grupo As String
    Private _Codigo As String
    ''' <summary>
    ''' Stored in the ORDENDECOMPRA column, the one field whose column name differs from its own.
    ''' </summary>
    Private _OrdenCompra As String
    ''' <summary>
    ''' Kept as a String, although Ensamblado and DetalleEnsamblado are Integers; it is copied to
    ''' and from IDENSAMBLADO unchanged.
    ''' </summary>
    Private _IdEnsamblado As String

    ''' <summary>
    ''' Ids waiting for Eliminar, in insertion order; the Collection accepts the same id more than
    ''' once.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property

    Public Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal Value As Decimal)
            _TarifaIva = Value
        End Set
    End Property

    Public Property NumeroRemision() As String
        Get
            Return _NumeroRemision
        End Get
        Set(ByVal Value As String)
            _NumeroRemision = Value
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

    Public Property DetalleEnsamblado() As Integer
        Get
            Return _DetalleEnsamblado
        End Get
        Set(ByVal Value As Integer)
            _DetalleEnsamblado = Value
        End Set
    End Property

    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property

    Public Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal Value As String)
            _NumeroPedido = Value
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

    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property

    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal Value As String)
            _Serie = Value
        End Set
    End Property

    Public Property Dolares() As Decimal
        Get
            Return _Dolares
        End Get
        Set(ByVal Value As Decimal)
            _Dolares = Value
        End Set
    End Property

    Public Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal Value As String)
            _CodigoProd = Value
        End Set
    End Property

    Public Property PlanProd() As String
        Get
            Return _PlanProd
        End Get
        Set(ByVal Value As String)
            _PlanProd = Value
        End Set
    End Property

    Public Property DescripcionDos() As String
        Get
            Return _DescripcionDos
        End Get
        Set(ByVal Value As String)
            _DescripcionDos = Value
        End Set
    End Property

    Public Property IdEnsamblado() As String
        Get
            Return _IdEnsamblado
        End Get
        Set(ByVal Value As String)
            _IdEnsamblado = Value
        End Set
    End Property

    Public Property Costo() As Decimal
        Get
            Return _Costo
        End Get
        Set(ByVal Value As Decimal)
            _Costo = Value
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

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Public Property OrdenCompra() As String
        Get
            Return _OrdenCompra
        End Get
        Set(ByVal Value As String)
            _OrdenCompra = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a row from the current fields and returns ID as read after Save. All twenty-four
    ''' columns are written, so unset fields go in as Nothing or 0.
    ''' </summary>
    Public Function InsertarDetalle() As Integer
        Dim Factura As New TBLDETALLESFACTURAS
        With Factura
            .AddNew()
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .NUMEROREMISION = _NumeroRemision
            .ENSAMBLADO = _Ensamblado
            .DETALLEENSAMBLADO = _DetalleEnsamblado
            .ANULADO = _Anulado
            .NUMEROPEDIDO = _NumeroPedido
            .CCOSTOS = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .SERIE = _Serie
            .DOLARES = _Dolares
            .CODIGOPROD = _CodigoProd
            .PLANPROD = _PlanProd
            .DESCRIPCIONDOS = _DescripcionDos
            .IDENSAMBLADO = _IdEnsamblado
            .COSTO = _Costo
            .CODIGO = _Codigo
            .GRUPO = _Grupo
            .ORDENDECOMPRA = _OrdenCompra
            .Save()
            Return .ID
        End With
    End Function

    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim Factura As New TBLDETALLESFACTURAS
        With Factura
            ' Filters on NUMERO equal to the given invoice number, sorts by ID ascending and
            ' returns a detached DataTable copy; this instance's fields are not changed.
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Replaces every field, Id included, with the stored row, so values set earlier through the
    ''' properties are lost.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim Factura As New TBLDETALLESFACTURAS
        With Factura
            .LoadByPrimaryKey(Id)
            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Cantidad = .CANTIDAD
            _Descuento = .DESCUENTO
            _TarifaIva = .TARIFAIVA
            _NumeroRemision = .NUMEROREMISION
            _Ensamblado = .ENSAMBLADO
            _DetalleEnsamblado = .DETALLEENSAMBLADO
            _Anulado = .ANULADO
            _NumeroPedido = .NUMEROPEDIDO
            _Ccostos = .CCOSTOS
            _UnidadMedida = .UNIDADMEDIDA
            _Serie = .SERIE
            _Dolares = .DOLARES
            _CodigoProd = .CODIGOPROD
            _PlanProd = .PLANPROD
            _DescripcionDos = .DESCRIPCIONDOS
            _IdEnsamblado = .IDENSAMBLADO
            _Costo = .COSTO
            _Codigo = .CODIGO
            _Grupo = .GRUPO
            _OrdenCompra = .ORDENDECOMPRA
        End With
    End Sub

    ''' <summary>
    ''' Overwrites all twenty-four columns of row Id, NUMERO included, from the fields. Calling
    ''' CargarDetalle first and then changing properties keeps untouched columns as stored.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim Factura As New TBLDETALLESFACTURAS
        With Factura
            .LoadByPrimaryKey(Id)
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .NUMEROREMISION = _NumeroRemision
            .ENSAMBLADO = _Ensamblado
            .DETALLEENSAMBLADO = _DetalleEnsamblado
            .ANULADO = _Anulado
            .NUMEROPEDIDO = _NumeroPedido
            .CCOSTOS = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .SERIE = _Serie
            .DOLARES = _Dolares
            .CODIGOPROD = _CodigoProd
            .PLANPROD = _PlanProd
            .DESCRIPCIONDOS = _DescripcionDos
            .IDENSAMBLADO = _IdEnsamblado
            .COSTO = _Costo
            .CODIGO = _Codigo
            .GRUPO = _Grupo
            .ORDENDECOMPRA = _OrdenCompra
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Processes the queue in order with no Try. An exception leaves the method before Clear, so
    ''' every queued id stays in the queue, including those already deleted.
    ''' </summary>
    Public Sub Eliminar()
        Dim Factura As String
        Dim Tran As New Transacciones
        Dim Enc As New TBLFACTURAS
        Dim Mov As New TBLMOVIMIENTOS
        ' Kar is one instance shared by all iterations, while Kar1 and Hist are created anew for
        ' each id.
        Dim Kar As New Movimientos

        For Each Factura In _DetallesEliminados
            Dim Kar1 As New Movimientos
            Dim Hist As New HistorialMovimientos

            Dim Det As New TBLDETALLESFACTURAS
            With Det
                ' Loads the line by a filter on ID alone, not by LoadByPrimaryKey. Factura is a
                ' String, so the Integer id from the queue is converted to text here.
                .Where.ID.Value = Factura
                .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
                .Query.Load("AND")
            End With

            ' The header's key is the line's NUMERO; Enc is reused, and each call reloads it for
            ' the current line.
            Enc.LoadByPrimaryKey(Det.NUMERO)

            With Hist
                ' The history entry takes the user and warehouse from the invoice header and is
                ' stamped with the current time.
                .Usuario = Enc.CLAVEUSUARIO
                .Numero = Enc.NUMERO
                .Fecha = Date.Now
                .Modulo = Modulos.Facturas
                .Proceso = Procesos.Eliminado
                .Referencia = Det.REFERENCIA
                .Bodega = Enc.BODEGA

                ' Existence is checked on warehouse, month, cost center and reference, but the
                ' opening balance is read by month, reference and warehouse only; with no kardex
                ' record the opening balance is 0.
                If Kar1.ValidarExistencia(Enc.BODEGA, Enc.MES, Det.CCOSTOS, Det.REFERENCIA) = True Then
                    .SaldoInicial = Kar1.CargarKardexSaldosPorBodegaB(Enc.MES, Det.REFERENCIA, Enc.BODEGA)
                Else
                    .SaldoInicial = 0
                End If

                ' Deleting a sold line returns its quantity to stock, so it is recorded as an
                ' addition: an opening balance of 20 and CANTIDAD 3 give a final balance of 23.
                .Suma = Det.CANTIDAD
                .Resta = 0
                .SaldoFinal = (.SaldoInicial + Det.CANTIDAD)
                ' Inserted before the kardex change below, so SaldoInicial is the balance before
                ' this reversal.
                .Insertar()
            End With

            If Kar.ValidarExistencia(Enc.BODEGA, Enc.MES, Det.CCOSTOS, Det.REFERENCIA) = True Then
                ' Ventas is read after ValidarExistencia returns True for the same keys and is
                ' written back reduced: 15 minus 3 gives 12. Without a matching record, only the
                ' history entry and the row deletion happen.
                Kar.Ventas = (Kar.Ventas - Det.CANTIDAD)
                Kar.Modificar(Enc.BODEGA, Enc.MES, Det.CCOSTOS, Det.REFERENCIA)
            End If

            ' A fresh entity is loaded with the same ID filter and deleted, while Det stays
            ' loaded.
            Dim DetallesFacturas As New TBLDETALLESFACTURAS
            With DetallesFacturas
                .Where.ID.Value = Factura
                .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
                .Query.Load("AND")

                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Reached only after every queued id has been deleted.
        _DetallesEliminados.Clear()
    End Sub


End Class
