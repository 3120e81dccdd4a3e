' Holds one purchase-order header in memory and reads and writes it in TBLORDENESCOMPRAS through
' the CapaDatos dOOdads class. Each method works on a new, unnamed data object inside a With New
' block, so the private fields are the only state shared between calls. The usual order for an
' edit is CargarEncabezado, change the properties, then ModificarEncabezado with the same number;
' new orders go through InsertarEncabezado. Eliminar only flags the order as annulled, and the
' listing methods return DataTables sorted by numero.
Imports System.Data.SqlClient
Imports MyGeneration.dOOdads
Imports CapaDatos

#Region "OrdenesCompra"
Public Class OrdenesCompras
    ''' <summary>
    ''' Espera, Despacho, Departamento, Documento, FormaPago and SitioEntrega are only held in
    ''' memory: no method in this class writes them to the table or reads them from it.
    ''' </summary>
    Private _Numero As String
    Private _Mes As String
    Private _Fecha As DateTime
    Private _Anulado As Boolean
    Private _Espera As Integer
    Private _Despacho As DateTime
    Private _Factura As String
    Private _Nit As String
    Private _Iva As Decimal
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _FechaCreacion As DateTime
    Private _ClaveUsuario As String
    Private _Departamento As String
    Private _Observaciones As String
    Private _Documento As String
    Private _FormaPago As String
    Private _SitioEntrega As String
    ''' <summary>
    ''' TasaCambio and Bodega are written by InsertarEncabezado and read by CargarEncabezado, but
    ''' ModificarEncabezado leaves their stored values unchanged.
    ''' </summary>
    Private _TasaCambio As Decimal
    Private _Bodega As String
    Private _Zona As String
    Private _NoCartera As Integer


    ''' <summary>
    ''' Leaves every field at its default: Nothing for strings, 0 for numbers, False for Anulado and
    ''' DateTime.MinValue for dates.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Property Numero() As String
        Get
            Return (_Numero)
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Public Property Espera() As Integer
        Get
            Return (_Espera)
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return (_Mes)
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property
    Public Property Anulado() As Boolean
        Get
            Return (_Anulado)
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property
    Public Property Fecha() As DateTime
        Get
            Return (_Fecha)
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property
    Public Property Nit() As String
        Get
            Return (_Nit)
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property
    Public Property Factura() As String
        Get
            Return (_Factura)
        End Get
        Set(ByVal Value As String)
            _Factura = Value
        End Set
    End Property
    Public Property Despacho() As DateTime
        Get
            Return (_Despacho)
        End Get
        Set(ByVal Value As DateTime)
            _Despacho = Value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return (_Valor)
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Public Property Descuento() As Decimal
        Get
            Return (_Descuento)
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property
    Public Property Departamento() As String
        Get
            Return (_Departamento)
        End Get
        Set(ByVal Value As String)
            _Departamento = Value
        End Set
    End Property
    Public Property Observaciones() As String
        Get
            Return (_Observaciones)
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property
    Public Property Iva() As Decimal
        Get
            Return (_Iva)
        End Get
        Set(ByVal Value As Decimal)
            _Iva = Value
        End Set
    End Property
    Public Property FormaPago() As String
        Get
            Return (_FormaPago)
        End Get
        Set(ByVal Value As String)
            _FormaPago = Value
        End Set
    End Property
    Public Property SitioEntrega() As String
        Get
            Return (_SitioEntrega)
        End Get
        Set(ByVal Value As String)
            _SitioEntrega = Value
        End Set
    End Property
    Public Property TasaCambio() As Decimal
        Get
            Return (_TasaCambio)
        End Get
        Set(ByVal Value As Decimal)
            _TasaCambio = Value
        End Set
    End Property
    Public Property FechaCreacion() As DateTime
        Get
            Return (_FechaCreacion)
        End Get
        Set(ByVal Value As DateTime)
            _FechaCreacion = Value
        End Set
    End Property
    Public Property ClaveUsuario() As String
        Get
            Return (_ClaveUsuario)
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property
    Public Property Documento() As String
        Get
            Return (_Documento)
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property
    Public Property Bodega() As String
        Get
            Return (_Bodega)
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property
    Public Property Zona() As String
        Get
            Return (_Zona)
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property
    Public Property NoCartera() As Integer
        Get
            Return (_NoCartera)
        End Get
        Set(ByVal Value As Integer)
            _NoCartera = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes a new row from the current fields; Numero is not checked for duplicates here, so call
    ''' ValidarExistencia first if that matters.
    ''' </summary>
    Public Sub InsertarEncabezado()
        With New CapaDatos.TBLORDENESCOMPRAS
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            ' CInt(True) is -1 in VB, so an order created annulled is stored as -1 and a live one
            ' as 0.
            .Anulado = CInt(_Anulado)
            .Fecha = _Fecha
            .Factura = _Factura
            .Nit = _Nit
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .OBSERVACIONES = _Observaciones
            .TASACAMBIO = _TasaCambio
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .BODEGA = _Bodega
            .ZONA = _Zona
            .Nocartera = _NoCartera
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Unlike the CxC and CxP header updates, this one also rewrites Mes, but it skips TasaCambio
    ''' and Bodega; Numero stays as the key passed in. Every listed column is overwritten, so fields
    ''' left at their defaults replace stored data; fill the object with CargarEncabezado first.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        With New CapaDatos.TBLORDENESCOMPRAS
            .LoadByPrimaryKey(Numero)
            .Mes = _Mes
            .Anulado = CInt(_Anulado)
            .Fecha = _Fecha
            .Nit = _Nit
            .Factura = _Factura
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .ZONA = _Zona
            .OBSERVACIONES = _Observaciones
            .Nocartera = _NoCartera
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Sets Anulado to 1 and saves; the row stays and still shows in the listings. CargarEncabezado
    ''' reads both 1 and -1 back as True.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        With New CapaDatos.TBLORDENESCOMPRAS
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' True when the key lookup returns at least one row, annulled orders included.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim oFacturasCxP As New CapaDatos.TBLORDENESCOMPRAS
        oFacturasCxP.LoadByPrimaryKey(Numero)
        If oFacturasCxP.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function ListarTodos() As DataTable
        ' Loads all orders, annulled ones too, highest numero first.
        With New CapaDatos.TBLORDENESCOMPRAS
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
            Return (.DefaultView.ToTable)
        End With
    End Function
    ''' <summary>
    ''' The Equal operator means the Nit must match exactly; a % in the value gets no wildcard
    ''' meaning, unlike the LIKE search used for CxP notes.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        With New CapaDatos.TBLORDENESCOMPRAS
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
            Return (.DefaultView.ToTable)
        End With
    End Function
    ''' <summary>
    ''' Forwards to the data-layer ListarFacturasPorNumero, which decides how the number is matched.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim oCapaDatos As New CapaDatos.TBLORDENESCOMPRAS
        Return oCapaDatos.ListarFacturasPorNumero(Numero)
    End Function
    ''' <summary>
    ''' Copies the stored row into the fields, covering the same columns InsertarEncabezado writes.
    ''' The six memory-only fields keep their current values, and any nonzero Anulado reads as True.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        With New CapaDatos.TBLORDENESCOMPRAS
            .LoadByPrimaryKey(Numero)
            Me._Numero = .Numero
            Me._Mes = .Mes
            Me._Anulado = CBool(.Anulado)
            Me._Fecha = .Fecha
            Me._Factura = .Factura
            Me._Nit = .Nit
            Me._Valor = .Valor
            Me._Descuento = .Descuento
            Me._Iva = .Iva
            Me._TasaCambio = .TASACAMBIO
            Me._FechaCreacion = .FECHACREACION
            Me._ClaveUsuario = .CLAVEUSUARIO
            Me._Bodega = .BODEGA
            Me._Zona = .ZONA
            Me._Observaciones = .OBSERVACIONES
            Me._NoCartera = .Nocartera
        End With
    End Sub
End Class
#End Region
