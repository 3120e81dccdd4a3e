''' <summary>
''' Keeps one order header (OrdenesConfeccion) and one of its detail lines
''' (DetallesOrdenesProduccionTextil) in memory, and moves them to and from the CapaDatos table
''' objects through dOOdads calls such as AddNew, LoadByPrimaryKey, Query.Load and Save. Each class
''' holds a single record in private fields. A caller either fills the properties and calls an
''' insert or modify method to write them, or calls a load method to fill the fields from a stored
''' row and then reads the properties. Header and lines share the order number, which CargarDetalles
''' uses to fetch the lines of one header. Listing methods return DataTables, while detail deletions
''' are queued by Id and carried out together by Eliminar.
''' </summary>
Public Class OrdenesConfeccion

    Private _Numero As String
    Private _TipoOrden As String
    Private _Nit As String
    Private _Proveedor As String
    Private _Mes As String

    Private _FechaCreacion As DateTime
    Private _Fecha As DateTime
    Private _FechaEntrega As DateTime
    Private _Referencia As String
    Private _Bodega As String
    Private _BodegaInsumos As String
    ''' <summary>
    ''' Marks the order as annulled. Eliminar sets the stored column directly. The listing and
    ''' existence checks in this class do not filter on it.
    ''' </summary>
    Private _Anulado As Boolean
    Private _Espera As Integer
    Private _Valor As Decimal
    Private _ClaveUsuario As String
    Private _Observaciones As String
    Private _SitioEntrega As String
    Private _Zona As String
    Private _ConsumoTela As Decimal
    Private _TotalPrendasConfeccionar As Decimal
    Private _Campaña As String
    Private _OrdenCompra As String
    Private _NumeroLiquidacion As String

    Public Property Numero() As String
        Get
            Return _Numero
        End Get

        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Public Property TipoOrden() As String
        Get
            Return _TipoOrden
        End Get

        Set(ByVal Value As String)
            _TipoOrden = Value
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return _Nit
        End Get

        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return _Mes
        End Get

        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    Public Property Proveedor() As String
        Get
            Return _Proveedor
        End Get

        Set(ByVal Value As String)
            _Proveedor = Value
        End Set
    End Property

    Public Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get

        Set(ByVal Value As DateTime)
            _FechaCreacion = Value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get

        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Public Property FechaEntrega() As DateTime
        Get
            Return _FechaEntrega
        End Get

        Set(ByVal Value As DateTime)
            _FechaEntrega = Value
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

    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get

        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property

    Public Property BodegaInsumos() As String
        Get
            Return _BodegaInsumos
        End Get

        Set(ByVal Value As String)
            _BodegaInsumos = Value
        End Set
    End Property

    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get

        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get

        Set(ByVal Value As Integer)
            _Espera = Value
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

    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get

        Set(ByVal Value As String)
            _ClaveUsuario = Value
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

    Public Property SitioEntrega() As String
        Get
            Return _SitioEntrega
        End Get

        Set(ByVal Value As String)
            _SitioEntrega = Value
        End Set
    End Property

    Public Property ConsumoTela() As Decimal
        Get
            Return _ConsumoTela
        End Get

        Set(ByVal Value As Decimal)
            _ConsumoTela = Value
        End Set
    End Property

    Public Property TotalPrendasConfeccionar() As Decimal
        Get
            Return _TotalPrendasConfeccionar
        End Get

        Set(ByVal Value As Decimal)
            _TotalPrendasConfeccionar = Value
        End Set
    End Property

    Public Property Campaña() As String
        Get
            Return _Campaña
        End Get

        Set(ByVal Value As String)
            _Campaña = Value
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

    Public Property NumeroLiquidacion() As String
        Get
            Return _NumeroLiquidacion
        End Get

        Set(ByVal Value As String)
            _NumeroLiquidacion = Value
        End Set
    End Property

    Public Property Zona() As String
        Get
            Return _Zona
        End Get

        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the current field values as a new header row. AddNew opens an empty row on a fresh
    ''' table object, and every field, Numero included, is copied into it. ValidarExistencia can be
    ''' called first to learn whether the number is already stored.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim Encabezado As New CapaDatos.TBLORDENESCONFECCION
        With Encabezado

            .AddNew()
            .Numero = Me._Numero
            .Tipoorden = Me._TipoOrden
            .Nit = Me._Nit
            .Proveedor = Me._Proveedor
            .Mes = Me._Mes
            .Anulado = Me._Anulado
            .FECHACREACION = Me._FechaCreacion
            .Fecha = Me._Fecha
            .Fechaentrega = Me._FechaEntrega
            .Referencia = Me._Referencia
            .BODEGA = Me._Bodega
            .BODEGAINSUMOS = Me._BodegaInsumos
            .Anulado = Me._Anulado
            .Espera = Me._Espera
            .Valor = Me._Valor
            .CLAVEUSUARIO = Me._ClaveUsuario
            .OBSERVACIONES = Me._Observaciones
            .SITIOENT = Me._SitioEntrega
            .ZONA = Me._Zona
            .Consumotela = Me._ConsumoTela
            .Totalprendasconfeccionar = Me._TotalPrendasConfeccionar
            .Campana = Me._Campaña
            .Ordencompra = Me._OrdenCompra
            .Numeroliquidacion = Me._NumeroLiquidacion

            ' Nothing reaches the database until Save runs. If an assignment above throws, no row
            ' is written.
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Overwrites the stored header whose key is the Numero argument with this object's fields.
    ''' _Numero is not copied, so the record keeps the key it was loaded by even when the Numero
    ''' property holds another value. Every other column is overwritten. A caller that changed only
    ''' one property should first fill the rest, for example with CargarEncabezado, or this object's
    ''' empty strings and default dates and numbers replace the stored values.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim Encabezado As New CapaDatos.TBLORDENESCONFECCION
        With Encabezado

            .LoadByPrimaryKey(Numero)
            .Tipoorden = Me._TipoOrden
            .Nit = Me._Nit
            .Proveedor = Me._Proveedor
            .Mes = Me._Mes
            .Anulado = Me._Anulado
            .FECHACREACION = Me._FechaCreacion
            .Fecha = Me._Fecha
            .Fechaentrega = Me._FechaEntrega
            .Referencia = Me._Referencia
            .BODEGA = Me._Bodega
            .BODEGAINSUMOS = Me._BodegaInsumos
            .Anulado = Me._Anulado
            .Espera = Me._Espera
            .Valor = Me._Valor
            .CLAVEUSUARIO = Me._ClaveUsuario
            .OBSERVACIONES = Me._Observaciones
            .SITIOENT = Me._SitioEntrega
            .ZONA = Me._Zona
            .Consumotela = Me._ConsumoTela
            .Totalprendasconfeccionar = Me._TotalPrendasConfeccionar
            .Campana = Me._Campaña
            .Ordencompra = Me._OrdenCompra
            .Numeroliquidacion = Me._NumeroLiquidacion

            .Save()

        End With

    End Sub


    ''' <summary>
    ''' Annuls a header instead of deleting it. The row found by primary key with the given value
    ''' stays in the table, and only its Anulado column is changed before saving. The argument is
    ''' used as the primary key, the same key the other methods receive as Numero.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)

        Dim Trans As New Transacciones()

        Dim Encabezado As New CapaDatos.TBLORDENESCONFECCION
        Dim Detalles As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        Dim Movimientos As New CapaDatos.TBLMOVIMIENTOS

        With Encabezado

            .LoadByPrimaryKey(Referencia)
            .Anulado = 1
            .Save()

            Detalles.LoadAll()

        End With

    End Sub

    ''' <summary>
    ''' Reports whether a header with this number is stored. It loads by primary key and tests
    ''' RowCount, so a number that is not found gives zero rows and False. Annulled headers still
    ''' count, because Anulado is not examined.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim vEncabezado As New CapaDatos.TBLORDENESCONFECCION
        With vEncabezado

            .LoadByPrimaryKey(Numero)

            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With

    End Function


    ''' <summary>
    ''' Returns every stored header, annulled ones included, with the highest numero first. No Where
    ''' value is set, so the load applies no filter.
    ''' </summary>
    Public Function ListarTodos() As DataTable

        Dim Registros As New CapaDatos.TBLORDENESCONFECCION
        With Registros
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load("AND")
            ' DataView.ToTable builds a new DataTable from the loaded rows. The caller receives a
            ' table separate from the data object created here.
            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Finds headers whose number contains the given text anywhere, in ascending number order.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable

        Dim Registros As New CapaDatos.TBLORDENESCONFECCION
        With Registros

            ' Wraps the text in SQL wildcards. For example, "12" becomes "%12%", which matches
            ' "12", "0120" and "A12". An empty argument becomes "%%" and matches every non-null
            ' number.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like

            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Performs the same primary-key lookup and RowCount test as ValidarExistencia and gives the
    ''' same answer for the same number.
    ''' </summary>
    Public Function ValidarExistenciaPedido(ByVal Numero As String) As Boolean

        Dim Registros As New CapaDatos.TBLORDENESCONFECCION
        With Registros

            .LoadByPrimaryKey(Numero)

            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With

    End Function

    ''' <summary>
    ''' Fills every field from the stored header with this number. Properties read before this call,
    ''' or before values are set, return the field defaults. Calling it before changing a few
    ''' properties and then ModificarEncabezado keeps the untouched columns as they were stored.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)

        Dim Registro As New CapaDatos.TBLORDENESCONFECCION
        With Registro

            .LoadByPrimaryKey(Numero)

            _Numero = .Numero
            _TipoOrden = .Tipoorden
            _Nit = .Nit
            _Proveedor = .Proveedor
            _Mes = .Mes
            _Anulado = .Anulado
            _FechaCreacion = .FECHACREACION
            _Fecha = .Fecha
            _FechaEntrega = .Fechaentrega
            _Referencia = .Referencia
            _Bodega = .BODEGA
            _BodegaInsumos = .BODEGAINSUMOS
            _Anulado = .Anulado
            _Espera = .Espera
            _Valor = .Valor
            _ClaveUsuario = .CLAVEUSUARIO
            _Observaciones = .OBSERVACIONES
            _SitioEntrega = .SITIOENT
            _Zona = .ZONA
            _ConsumoTela = .Consumotela
            _TotalPrendasConfeccionar = .Totalprendasconfeccionar
            _Campaña = .Campana
            _OrdenCompra = .Ordencompra
            _NumeroLiquidacion = .Numeroliquidacion

        End With

    End Sub

End Class

''' <summary>
''' Holds one detail line of an order, keyed by Id, and tied to its header by Numero. The same
''' instance also collects the Ids of lines to delete and removes them in one pass.
''' </summary>
Public Class DetallesOrdenesProduccionTextil

    Private _Numero As String
    Private _Id As Integer
    Private _Asignacion As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _UnidadMedida As String
    Private _Lote As String
    Private _Rollo As String
    Private _Consumo As Decimal
    Private _ConsumoSubtotal As Decimal
    Private _Valor As Decimal
    Private _Subtotal As Decimal
    Private _Anulado As Integer
    Private _Ccostos As String
    Private _Ensamblado As Integer

    ''' <summary>
    ''' Queue of line Ids waiting for deletion. It is created with the instance and so is never
    ''' Nothing. It is only emptied at the end of Eliminar.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Queues an Id for the next Eliminar call without touching the database yet. Duplicates are
    ''' not filtered, so the same Id added twice is processed twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Numero() As String
        Get
            Return _Numero
        End Get

        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return _Id
        End Get

        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Asignacion() As String
        Get
            Return _Asignacion
        End Get

        Set(ByVal Value As String)
            _Asignacion = Value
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

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get

        Set(ByVal Value As Decimal)
            _Cantidad = Value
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

    Public Property Lote() As String
        Get
            Return _Lote
        End Get

        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property

    Public Property Rollo() As String
        Get
            Return _Rollo
        End Get

        Set(ByVal Value As String)
            _Rollo = Value
        End Set
    End Property

    Public Property Consumo() As Decimal
        Get
            Return _Consumo
        End Get

        Set(ByVal Value As Decimal)
            _Consumo = Value
        End Set
    End Property

    Public Property ConsumoSubtotal() As Decimal
        Get
            Return _ConsumoSubtotal
        End Get

        Set(ByVal Value As Decimal)
            _ConsumoSubtotal = Value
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

    Public Property Subtotal() As Decimal
        Get
            Return _Subtotal
        End Get

        Set(ByVal Value As Decimal)
            _Subtotal = Value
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

    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get

        Set(ByVal Value As String)
            _Ccostos = Value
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

    ''' <summary>
    ''' Writes the current fields as a new detail row. _Id is not copied into the row. Numero must
    ''' hold the header's number, because CargarDetalles finds lines only by an exact match on it.
    ''' </summary>
    Public Sub InsertarDetalle()

        Dim Detalle As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        With Detalle

            .AddNew()
            .Numero = Me._Numero
            .Asignacion = Me._Asignacion
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Cantidad = Me._Cantidad
            .UNIDADMEDIDA = Me._UnidadMedida
            .Lote = Me._Lote
            .Rollo = Me._Rollo
            .Consumo = Me._Consumo
            .Consumosubtotal = Me._ConsumoSubtotal
            .Valor = Me._Valor
            .Subtotal = Me._Subtotal
            .Anulado = Me._Anulado
            .Ccostos = Me._Ccostos
            .ENSAMBLADO = Me._Ensamblado

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Returns every line whose Numero equals the given header number exactly, ordered by ascending
    ''' id. Unlike ListarPorNumero, no wildcards are added. Lines with any Anulado value are
    ''' included.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable

        Dim Registros As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        With Registros
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Fills all fields, Id included, from the line stored under this Id. Callers read the
    ''' properties afterwards or call Modificar with the same Id.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)

        Dim Registro As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        With Registro

            .LoadByPrimaryKey(Id)

            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _Lote = .Lote
            _Rollo = .Rollo
            _Consumo = .Consumo
            _ConsumoSubtotal = .Consumosubtotal
            _Valor = .Valor
            _Subtotal = .Subtotal
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Ensamblado = .ENSAMBLADO

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Overwrites the line stored under this Id with every field of this object. Unlike the header
    ''' update, Numero is written too, so a changed Numero property moves the line to another order.
    ''' Fields left at their defaults overwrite stored values, so the object should be loaded with
    ''' CargarDetalle first when only some values change.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)

        Dim Detalle As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        With Detalle

            .LoadByPrimaryKey(Id)

            .Numero = Me._Numero
            .Asignacion = Me._Asignacion
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Cantidad = Me._Cantidad
            .UNIDADMEDIDA = Me._UnidadMedida
            .Lote = Me._Lote
            .Rollo = Me._Rollo
            .Consumo = Me._Consumo
            .Consumosubtotal = Me._ConsumoSubtotal
            .Valor = Me._Valor
            .Subtotal = Me._Subtotal
            .Anulado = Me._Anulado
            .Ccostos = Me._Ccostos
            .ENSAMBLADO = Me._Ensamblado

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Loads the line that matches both the order number and the reference. Query.Load joins the
    ''' two Where conditions with AND.
    ''' </summary>
    Public Sub CargarDetalleLinea(ByVal Numero As String, ByVal Referencia As String)

        Dim Registro As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
        With Registro

            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")

            ' The columns read here come from the current row of the loaded result, which is the
            ' first one in id order. If two lines of the same order share a reference, the one
            ' with the lower id is taken. For example, lines with ids 7 and 12 give Id 7.
            Me.Id = .Id
            _Numero = .Numero
            _Asignacion = .Asignacion
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Cantidad = .Cantidad
            _UnidadMedida = .UNIDADMEDIDA
            _Lote = .Lote
            _Rollo = .Rollo
            _Consumo = .Consumo
            _ConsumoSubtotal = .Consumosubtotal
            _Valor = .Valor
            _Subtotal = .Subtotal
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _Ensamblado = .ENSAMBLADO

        End With

    End Sub

    ''' <summary>
    ''' Deletes, one at a time, every line whose Id was queued with AgregarDetalleEliminar. Each
    ''' delete uses a fresh table object that loads the row by key, marks it deleted and saves. For
    ''' example, after AgregarDetalleEliminar(5) and AgregarDetalleEliminar(9), rows 5 and 9 are
    ''' removed and the queue is empty, so a second call does nothing.
    ''' </summary>
    Public Sub Eliminar()

        ' The queued Integer values are read as String here and converted back with CInt before
        ' the lookup.
        For Each Id As String In _DetallesEliminados

            Dim Detalles As New CapaDatos.TBLDETALLESORDENESPRODUCCIONTEXTIL
            With Detalles

                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()

            End With

        Next

        ' Empties the queue only after the loop finishes. If a load or save throws part way
        ' through, every Id stays queued, including those already removed.
        _DetallesEliminados.Clear()

    End Sub

End Class
