' Holds one quote header in private fields exposed through read/write properties, and moves it to
' and from the TBLCOTIZACIONES table through the dOOdads data layer. InsertarEncabezado adds a new
' row from the fields. CargarEncabezado fills the fields from the row with a given number, and
' ModificarEncabezado writes them back over an existing row, so an edit goes load, change
' properties, modify. Eliminar voids a quote with a flag instead of removing it, and the listing
' methods return DataTables built from the table's default view. Each method creates its own table
' object, so only the fields carry state between calls.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class Cotizaciones
    ''' <summary>
    ''' The fields mirror the TBLCOTIZACIONES columns one to one. Until they are set or loaded they
    ''' hold Nothing, False, zero or the default Date, and those values are what InsertarEncabezado
    ''' or ModificarEncabezado would write.
    ''' </summary>
    Private _Numero As String
    Private _Mes As String
    ''' <summary>
    ''' True marks a voided quote. Eliminar sets this column in the database rather than deleting
    ''' the row.
    ''' </summary>
    Private _Anulado As Boolean
    Private _Fecha As Date
    Private _Nit As String
    Private _Vencimiento As Date
    Private _Vendedor As String
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _Iva As Decimal
    Private _Bodega As String
    Private _Espera As Integer
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    Private _Observaciones As String
    Private _SitioEntrega As String
    Private _Zona As String
    Private _FormaPago As String
    Private _TiempoEntrega As String
    Private _Garantia As Decimal
    Private _Perdidas As String
    Private _Otros As String
    ''' <summary>
    ''' The three extra observation fields map to the columns OBSERVACIONESA, OBSERVACIONESB and
    ''' OBSERVACIONC. The last column name does not follow the pattern of the field names.
    ''' </summary>
    Private _ObservacionesA As String
    Private _ObservacionesB As String
    Private _ObservacionesC As String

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
        Set(ByVal Value As Date)
            _Fecha = Value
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

    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As Date)
            _Vencimiento = Value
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

    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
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

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
    End Property

    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal Value As String)
            _FormaPago = Value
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

    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property

    Public Property TiempoEntrega() As String
        Get
            Return _TiempoEntrega
        End Get
        Set(ByVal Value As String)
            _TiempoEntrega = Value
        End Set
    End Property

    Public Property Garantia() As Decimal
        Get
            Return _Garantia
        End Get
        Set(ByVal Value As Decimal)
            _Garantia = Value
        End Set
    End Property

    Public Property Perdidas() As String
        Get
            Return _Perdidas
        End Get
        Set(ByVal Value As String)
            _Perdidas = Value
        End Set
    End Property

    Public Property Otros() As String
        Get
            Return _Otros
        End Get
        Set(ByVal Value As String)
            _Otros = Value
        End Set
    End Property

    Public Property ObservacionesA() As String
        Get
            Return _ObservacionesA
        End Get
        Set(ByVal Value As String)
            _ObservacionesA = Value
        End Set
    End Property

    Public Property ObservacionesB() As String
        Get
            Return _ObservacionesB
        End Get
        Set(ByVal Value As String)
            _ObservacionesB = Value
        End Set
    End Property

    Public Property ObservacionesC() As String
        Get
            Return _ObservacionesC
        End Get
        Set(ByVal Value As String)
            _ObservacionesC = Value
        End Set
    End Property


    ''' <summary>
    ''' Adds a new row with every field copied in, including Numero, and saves it. This method does
    ''' not look for an existing row with the same number, so callers that must avoid duplicates can
    ''' call ValidarExistencia first.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim encabezado As New TBLCOTIZACIONES

        With encabezado
            ' AddNew must come first so that there is a current row for the column setters below
            ' to write into.
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Vencimiento = _Vencimiento
            .Vendedor = _Vendedor
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .Bodega = _Bodega
            .Espera = _Espera
            ' From here on, the table's properties are the uppercase column names, several of them
            ' abbreviated (SITIOENT, FORMAPAG, TIEMPOENT). Match each one to its field by this
            ' list, not by similar names.
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .SITIOENT = _SitioEntrega
            .FORMAPAG = _FormaPago
            .TIEMPOENT = _TiempoEntrega
            .GARANTIA = _Garantia
            .PERDIDAS = _Perdidas
            .OTROS = _Otros
            .OBSERVACIONESA = _ObservacionesA
            .OBSERVACIONESB = _ObservacionesB
            .OBSERVACIONC = _ObservacionesC
            .ZONA = _Zona
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose key is the Numero argument and overwrites every other column with the
    ''' fields. The key column is not assigned, so the argument, not _Numero, decides which row
    ''' changes, and the quote keeps its number.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim encabezado As New TBLCOTIZACIONES

        With encabezado
            .LoadByPrimaryKey(Numero)
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Vencimiento = _Vencimiento
            .Vendedor = _Vendedor
            .Valor = _Valor
            .Descuento = _Descuento
            .Iva = _Iva
            .Bodega = _Bodega
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .SITIOENT = _SitioEntrega
            .FORMAPAG = _FormaPago
            .TIEMPOENT = _TiempoEntrega
            .GARANTIA = _Garantia
            .PERDIDAS = _Perdidas
            .OTROS = _Otros
            .OBSERVACIONESA = _ObservacionesA
            .OBSERVACIONESB = _ObservacionesB
            .OBSERVACIONC = _ObservacionesC
            .ZONA = _Zona
            ' Save writes the loaded row back as an update, with every column listed above
            ' replaced, even those the caller did not change.
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Voids rather than deletes. The quote row stays in the table with Anulado set, so its number
    ''' remains taken and ValidarExistencia still reports it as present.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim transacciones As New Transacciones
        Dim cotizaciones As New TBLCOTIZACIONES
        Dim detallesre As New TBLDETALLESCOTIZACIONES
        Dim movimientos As New CapaDatos.TBLMOVIMIENTOS

        With cotizaciones
            .LoadByPrimaryKey(Referencia)
            ' The integer 1 is converted to True when it is assigned to the Boolean column.
            .Anulado = 1
            .Save()
            detallesre.LoadAll()
        End With
    End Sub

    ''' <summary>
    ''' Loads by primary key and reports whether any row came back. A voided quote still counts as
    ''' existing because Anulado is not checked.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim detallesre As New TBLCOTIZACIONES

        detallesre.LoadByPrimaryKey(Numero)

        If detallesre.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Load runs with no Where values set, so it loads every row, sorted by number in descending
    ''' order. DefaultView.ToTable then returns the result as a new DataTable.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Tabla As New TBLCOTIZACIONES

        With Tabla
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Delegates to the table class's ListarFacturasPorNumero query and returns its result
    ''' unchanged.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim facturas As New TBLCOTIZACIONES

        Return facturas.ListarFacturasPorNumero(Numero)
    End Function

    ''' <summary>
    ''' Although the parameter is named Numero, its value is matched exactly against the Nit column.
    ''' Only quotes for that Nit are returned, and there is no partial matching.
    ''' </summary>
    Public Function ListarPorNit(ByVal Numero As String) As DataTable
        Dim cotizaciones As New TBLCOTIZACIONES

        With cotizaciones
            .Where.Nit.Value = Numero
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("nit", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies every column of the row with the given key into the fields, the reverse of
    ''' InsertarEncabezado. A following ModificarEncabezado call with the same number writes back
    ''' whatever the caller changed in between.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim encabezado As New TBLCOTIZACIONES

        With encabezado
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _Vencimiento = .Vencimiento
            _Vendedor = .Vendedor
            _Valor = .Valor
            _Descuento = .Descuento
            _Iva = .Iva
            _Bodega = .Bodega
            _Espera = .Espera
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _Observaciones = .OBSERVACIONES
            _SitioEntrega = .SITIOENT
            _FormaPago = .FORMAPAG
            _TiempoEntrega = .TIEMPOENT
            _Garantia = .GARANTIA
            _Perdidas = .PERDIDAS
            _Otros = .OTROS
            _ObservacionesA = .OBSERVACIONESA
            _ObservacionesB = .OBSERVACIONESB
            _ObservacionesC = .OBSERVACIONC
            _Zona = .ZONA
        End With
    End Sub
End Class
