' Represents the header of a production order and persists it to TBLORDENESPRODUCCION through the
' dOOdads entity of the same name. A caller either sets the properties and calls
' InsertarEncabezado, or calls CargarEncabezado with an order number and later ModificarEncabezado
' to write the values back. Eliminar annuls an order instead of removing its row. The query
' functions each build a fresh entity and return DataTables, so the private fields are the only
' state kept across calls. Several properties map to columns with different names, such as
' FechaDespacho to Despacho and FormaPago to FORMAPAG.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class OrdenesProduccion




    ''' <summary>
    ''' Order number. The load, modify and existence methods pass a value of this kind to
    ''' LoadByPrimaryKey, so it acts as the row key.
    ''' </summary>
    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Private _Mes As String
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    ''' <summary>
    ''' Annulment flag. Eliminar sets it on the stored row, and CargarEncabezado reads it back into
    ''' this field.
    ''' </summary>
    Private _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Private _Fecha As Date
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored in the Despacho column rather than a column named after the property.
    ''' </summary>
    Private _FechaDespacho As Date
    Public Property FechaDespacho() As Date
        Get
            Return _FechaDespacho
        End Get
        Set(ByVal Value As Date)
            _FechaDespacho = Value
        End Set
    End Property

    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    ''' <summary>
    ''' Mapped to the FORMAPAG column on insert, modify and load.
    ''' </summary>
    Private _FormaPago As String
    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal Value As String)
            _FormaPago = Value
        End Set
    End Property

    ''' <summary>
    ''' Mapped to the SITIOENT column on insert, modify and load.
    ''' </summary>
    Private _SitioEntrega As String
    Public Property SitioEntrega() As String
        Get
            Return _SitioEntrega
        End Get
        Set(ByVal Value As String)
            _SitioEntrega = Value
        End Set
    End Property

    Private _Departamento As String
    Public Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(ByVal Value As String)
            _Departamento = Value
        End Set
    End Property
    Private _Cotizacion As String
    Public Property Cotizacion() As String
        Get
            Return _Cotizacion
        End Get
        Set(ByVal Value As String)
            _Cotizacion = Value
        End Set
    End Property
    Private _Vendedor As String
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Value As String)
            _Vendedor = Value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Private _Descuento As Decimal
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property
    Private _Iva As Decimal
    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal Value As Decimal)
            _Iva = Value
        End Set
    End Property
    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property
    Private _FechaCreacion As Date
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
    End Property
    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property
    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property
    Private _Observaciones As String
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property
    Private _ObservacionD As String
    Public Property ObservacionD() As String
        Get
            Return _ObservacionD
        End Get
        Set(ByVal Value As String)
            _ObservacionD = Value
        End Set
    End Property
    Private _ObservacionT As String
    Public Property ObservacionT() As String
        Get
            Return _ObservacionT
        End Get
        Set(ByVal Value As String)
            _ObservacionT = Value
        End Set
    End Property
    Private _ObservacionC As String
    Public Property ObservacionC() As String
        Get
            Return _ObservacionC
        End Get
        Set(ByVal Value As String)
            _ObservacionC = Value
        End Set
    End Property

    Private _Observacion As String
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Private _TasaCambio As Decimal
    Public Property TasaCambio() As Decimal
        Get
            Return _TasaCambio
        End Get
        Set(ByVal Value As Decimal)
            _TasaCambio = Value
        End Set
    End Property
    Private _Documento As String
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property
    Private _NumeroDocumentoEspera As String
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
    End Property
    Private _Zona As String
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property
    Private _Bodega As String
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept as an Integer and copied unchanged to and from the TERMINADA column.
    ''' </summary>
    Private _Terminada As Integer
    Public Property Terminada() As Integer
        Get
            Return _Terminada
        End Get
        Set(ByVal Value As Integer)
            _Terminada = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept as an Integer and copied unchanged to and from the FACTURADA column.
    ''' </summary>
    Private _Facturada As Integer
    Public Property Facturada() As Integer
        Get
            Return _Facturada
        End Get
        Set(ByVal Value As Integer)
            _Facturada = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes every persisted field as a new order row. AddNew only stages the row, and Save
    ''' performs the insert. Numero comes from _Numero, so it must be set before the call.
    ''' ValidarExistencia reports whether that number is already stored.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Ordenes As New TBLORDENESPRODUCCION

        With Ordenes
            .AddNew() 'Agrega un nuevo registro
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Vendedor = _Vendedor
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .Espera = _Espera
            ' Creation date and user key are written exactly as the fields hold them, and nothing
            ' here fills them automatically.
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .TASACAMBIO = _TasaCambio
            .DOCUMENTO = _Documento
            .ZONA = _Zona
            .Despacho = _FechaDespacho
            .FORMAPAG = _FormaPago
            .SITIOENT = _SitioEntrega
            .DEPARTAMENTO = _Departamento
            .BODEGA = _Bodega
            .TERMINADA = _Terminada
            .FACTURADA = _Facturada

            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Locates the order by Numero and overwrites every other persisted column from the in-memory
    ''' fields. Numero itself is never assigned, so the key does not change here. Dates never set on
    ''' this instance are written as Date's default value, 1/1/0001.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)


        Dim Ordenes As New TBLORDENESPRODUCCION

        With Ordenes
            .LoadByPrimaryKey(Numero)
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Vendedor = _Vendedor
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            ' Reads through the property instead of the field, but the getter returns
            ' _Observaciones, so the stored value is the same.
            .OBSERVACIONES = Observaciones
            .TASACAMBIO = _TasaCambio
            .DOCUMENTO = _Documento
            .ZONA = _Zona
            .Despacho = _FechaDespacho
            .FORMAPAG = _FormaPago
            .SITIOENT = _SitioEntrega
            .DEPARTAMENTO = _Departamento
            .BODEGA = _Bodega
            .TERMINADA = _Terminada
            .FACTURADA = _Facturada
            .Save()
        End With


    End Sub

    ''' <summary>
    ''' Annuls the order instead of deleting it. The row stays in the table with Anulado set, since
    ''' the literal 1 converts to True for the Boolean column. Save then updates the loaded row,
    ''' where only that flag was changed.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)


        Dim Transacciones As Transacciones = New Transacciones
        Dim Ordenes As New TBLORDENESPRODUCCION
        Dim Detalles As New TBLDETALLESPEDIDOSCLIENTES
        Dim Movimientos As New TBLMOVIMIENTOS

        With Ordenes
            .LoadByPrimaryKey(Referencia)
            .Anulado = 1

            .Save()
        End With

        With Detalles

            .LoadAll()

        End With

    End Sub

    ''' <summary>
    ''' Returns True when a row with primary key Numero exists, and False otherwise.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim Ordenes As New TBLORDENESPRODUCCION

        With Ordenes
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then Return True Else Return False
        End With

    End Function

    ''' <summary>
    ''' Delegates the number search to the entity's ListarFacturasPorNumero query and returns that
    ''' table unchanged.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim ordenes As New TBLORDENESPRODUCCION
        Return ordenes.ListarFacturasPorNumero(Numero)

    End Function

    ''' <summary>
    ''' Loads every order sorted by the numero column descending and returns a standalone copy of
    ''' the default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim ordenes As New TBLORDENESPRODUCCION

        With ordenes

            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)

            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The Numero argument is compared for equality against the Nit column. Every returned row
    ''' therefore shares that Nit, so the ascending sort on nit does not order them relative to each
    ''' other.
    ''' </summary>
    Public Function ListarPorNit(ByVal Numero As String) As DataTable
        Dim ordenes As New TBLORDENESPRODUCCION

        With ordenes

            .Where.Nit.Value = Numero
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("nit", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Performs the same check as ValidarExistencia: a primary-key load on Numero, returning True
    ''' when at least one row comes back.
    ''' </summary>
    Public Function ValidarExistenciaPedido(ByVal Numero As String) As Boolean
        Dim ordenes As New TBLORDENESPRODUCCION
        With ordenes
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then Return True Else Return False
        End With

    End Function

    ''' <summary>
    ''' Fills every persisted field from the order with primary key Numero. Column names are mapped
    ''' back to properties, for example Despacho to FechaDespacho, FORMAPAG to FormaPago and
    ''' SITIOENT to SitioEntrega. A following ModificarEncabezado(Numero) writes the values back.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)

        Dim Ordenes As New TBLORDENESPRODUCCION
        With Ordenes
            .LoadByPrimaryKey(Numero)

            _Numero = .Numero
            _Mes = .Mes
            ' The stored flag lands in the Boolean field, so an order annulled by Eliminar loads
            ' with Anulado set to True.
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _Vendedor = .Vendedor
            _Valor = .Valor
            _Descuento = .Descuento
            _Iva = .Iva
            _Espera = .Espera
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _Observaciones = .OBSERVACIONES
            _TasaCambio = .TASACAMBIO
            _Documento = .DOCUMENTO
            _Zona = .ZONA
            _FechaDespacho = .Despacho
            _FormaPago = .FORMAPAG
            _SitioEntrega = .SITIOENT
            _Departamento = .DEPARTAMENTO
            _Bodega = .BODEGA
            _Terminada = .TERMINADA
            _Facturada = .FACTURADA
        End With


    End Sub

End Class
