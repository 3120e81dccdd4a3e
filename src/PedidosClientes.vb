' Holds one customer order header in private fields and moves it between those fields and the
' TBLPEDIDOSCLIENTES business object. Callers set the properties and then call InsertarEncabezado
' to add a row or ModificarEncabezado to update one. CargarEncabezado works the other way and
' fills the fields from a stored row. Eliminar flags a row as annulled instead of deleting it. The
' listing methods run filtered or sorted queries and return a DataTable built from the loaded
' view.
Imports System.Data.SqlClient
Imports CapaDatos
Imports System.Data

Public Class PedidosClientes
#Region "Declaraciones"
    ''' <summary>
    ''' _Numero is the order key. ModificarEncabezado, Eliminar and both validation methods look
    ''' rows up by the key passed as an argument, not by this field, so changing it after loading
    ''' doesn't redirect an update.
    ''' </summary>
    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Fecha As Date
    Private _Nit As String
    Private _FechaDespacho As Date
    Private _Vendedor As String
    ''' <summary>
    ''' _Cotizacion, _TrasladoGM, _ObservacionD, _ObservacionT, _ObservacionC, _Observacion and
    ''' _NumeroDocumentoEspera live only in memory. No insert, update or load method here copies
    ''' them to or from the table.
    ''' </summary>
    Private _Cotizacion As String
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _FormaPago As String
    Private _SitioEntrega As String
    Private _Departamento As String
    Private _Iva As Decimal
    Private _Documento As String
    Private _Espera As Integer
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    Private _TrasladoGM As Integer
    Private _Observaciones As String
    Private _ObservacionD As String
    Private _ObservacionT As String
    Private _ObservacionC As String
    Private _Observacion As String
    Private _TasaCambio As Decimal
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
#End Region

#Region "Propiedades"

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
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

    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property
    Public Property FechaDespacho() As Date
        Get
            Return _FechaDespacho
        End Get
        Set(ByVal value As Date)
            _FechaDespacho = value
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
    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal value As String)
            _FormaPago = value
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
    Public Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(ByVal value As String)
            _Departamento = value
        End Set
    End Property
    Public Property Cotizacion() As String
        Get
            Return _Cotizacion
        End Get
        Set(ByVal value As String)
            _Cotizacion = value
        End Set
    End Property
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Value As String)
            _Vendedor = Value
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
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property
    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal Value As Decimal)
            _Iva = Value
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
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As Date)
            _FechaCreacion = Value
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
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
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
    Public Property ObservacionD() As String
        Get
            Return _ObservacionD
        End Get
        Set(ByVal Value As String)
            _ObservacionD = Value
        End Set
    End Property
    Public Property ObservacionT() As String
        Get
            Return _ObservacionT
        End Get
        Set(ByVal Value As String)
            _ObservacionT = Value
        End Set
    End Property
    Public Property ObservacionC() As String
        Get
            Return _ObservacionC
        End Get
        Set(ByVal Value As String)
            _ObservacionC = Value
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Public Property TasaCambio() As Decimal
        Get
            Return _TasaCambio
        End Get
        Set(ByVal Value As Decimal)
            _TasaCambio = Value
        End Set
    End Property
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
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

#End Region

#Region "Métodos"
    ''' <summary>
    ''' Writes a new header row from the current field values. Properties left unset go in as their
    ''' defaults: Nothing for strings, zero for numbers and Date.MinValue for dates.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim oPedidoCliente As New TBLPEDIDOSCLIENTES()

        With oPedidoCliente
            ' AddNew must come before the assignments so they land on the new row. Save then
            ' persists it.
            .AddNew()
            .Numero = Me._Numero
            .Mes = Me._Mes
            .Anulado = Me._Anulado
            .Fecha = Me._Fecha
            .Nit = Me._Nit
            .Vendedor = Me._Vendedor
            .Valor = Me._Valor
            .Descuento = Me._Descuento
            .Iva = Me._Iva
            .Espera = Me._Espera
            .FECHACREACION = Me._FechaCreacion
            .CLAVEUSUARIO = Me._ClaveUsuario
            .OBSERVACIONES = Me._Observaciones
            .TASACAMBIO = Me._TasaCambio
            .DOCUMENTO = Me._Documento
            .ZONA = Me._Zona
            ' Several column names differ from the property names: Despacho holds FechaDespacho,
            ' FORMAPAG holds FormaPago and SITIOENT holds SitioEntrega. Keep this mapping in step
            ' with CargarEncabezado.
            .Despacho = Me._FechaDespacho
            .FORMAPAG = Me._FormaPago
            .SITIOENT = Me._SitioEntrega
            .DEPARTAMENTO = Me._Departamento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose key is the Numero argument, overwrites it with the current fields and
    ''' saves it. Numero and Nit are not reassigned, so the stored key and customer stay as they
    ''' were.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim oPedidoCliente As New TBLPEDIDOSCLIENTES()

        With oPedidoCliente
            .LoadByPrimaryKey(Numero)
            .Mes = Me._Mes
            .Anulado = Me._Anulado
            .Fecha = Me._Fecha
            .Vendedor = Me._Vendedor
            .Valor = Me._Valor
            .Descuento = Me._Descuento
            .Iva = Me._Iva
            .Espera = Me._Espera
            .FECHACREACION = Me._FechaCreacion
            .CLAVEUSUARIO = Me._ClaveUsuario
            ' Reads through the Observaciones property, which returns the same _Observaciones
            ' value that InsertarEncabezado uses.
            .OBSERVACIONES = Me.Observaciones
            .TASACAMBIO = Me._TasaCambio
            .DOCUMENTO = Me._Documento
            .ZONA = Me._Zona
            .Despacho = Me._FechaDespacho
            .FORMAPAG = Me._FormaPago
            .SITIOENT = Me._SitioEntrega
            .DEPARTAMENTO = Me._Departamento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Annuls the order in place. The header row stays in the table with its Anulado flag set, so
    ''' listings keep returning it.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim oTransacciones As New Transacciones()
        Dim oCotizacion As New TBLPEDIDOSCLIENTES
        Dim oCotizacionDetalle As New TBLDETALLESPEDIDOSCLIENTES
        Dim oMovimiento As New TBLMOVIMIENTOS

        With oCotizacion
            .LoadByPrimaryKey(Referencia)
            ' The integer 1 is stored in the same Anulado column that CargarEncabezado later reads
            ' back into the Boolean _Anulado.
            .Anulado = 1
            .Save()
            oCotizacionDetalle.LoadAll()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when LoadByPrimaryKey finds a row for the key, judged by RowCount.
    ''' ValidarExistenciaPedido performs the identical check.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim oTransacciones As New TBLPEDIDOSCLIENTES

        With oTransacciones
            .LoadByPrimaryKey(Numero)
            Return .RowCount > 0
        End With
    End Function

#End Region

#Region "Accesos a Datos"

    ''' <summary>
    ''' Loads every header with no filter, highest numero first. DefaultView.ToTable hands back a
    ''' new DataTable, so edits to the result don't touch the business object.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim oTraslados As New TBLPEDIDOSCLIENTES

        With oTraslados
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Despite the parameter name, this matches the Nit column exactly, giving every order of one
    ''' customer.
    ''' </summary>
    Public Function ListarPorNit(ByVal Numero As String) As DataTable
        Dim oPedidosClientes As New TBLPEDIDOSCLIENTES

        With oPedidosClientes
            .Where.Nit.Value = Numero
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("nit", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim oPedidosClientes As New TBLPEDIDOSCLIENTES

        With oPedidosClientes
            ' Wrapping the value in % turns LIKE into a substring search. For example, "12"
            ' becomes "%12%" and matches keys such as "0012" or "1203". A % or _ typed by the user
            ' also acts as a wildcard.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Same primary-key lookup as ValidarExistencia: RowCount &gt; 0 means an order with this key
    ''' is stored.
    ''' </summary>
    Public Function ValidarExistenciaPedido(ByVal Numero As String) As Boolean
        Dim oPedidosClientes As New TBLPEDIDOSCLIENTES

        With oPedidosClientes
            .LoadByPrimaryKey(Numero)
            Return .RowCount > 0
        End With
    End Function

    ''' <summary>
    ''' Fills the persisted fields from the row whose key is Numero, using the same column mapping
    ''' as the insert and update methods.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim oPedidosClientes As New TBLPEDIDOSCLIENTES

        With oPedidosClientes
            .LoadByPrimaryKey(Numero)
            ' Every persisted field is overwritten here, Numero and Nit included. The
            ' in-memory-only fields keep whatever values they held before the call.
            Me._Numero = .Numero
            Me._Mes = .Mes
            Me._Anulado = .Anulado
            Me._Fecha = .Fecha
            Me._Nit = .Nit
            Me._Vendedor = .Vendedor
            Me._Valor = .Valor
            Me._Descuento = .Descuento
            Me._Iva = .Iva
            Me._Espera = .Espera
            Me._FechaCreacion = .FECHACREACION
            Me._ClaveUsuario = .CLAVEUSUARIO
            Me._Observaciones = .OBSERVACIONES
            Me._TasaCambio = .TASACAMBIO
            Me._Documento = .DOCUMENTO
            Me._Zona = .ZONA
            Me._FechaDespacho = .Despacho
            Me._FormaPago = .FORMAPAG
            Me._SitioEntrega = .SITIOENT
            Me._Departamento = .DEPARTAMENTO
        End With
    End Sub

#End Region
End Class
