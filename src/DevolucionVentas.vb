' Holds the header of a sales return in memory and moves it to and from the TBLDEVOLUCIONVENTAS
' table through the CapaDatos entity. Callers either fill the properties and call
' InsertarEncabezado, or call CargarEncabezado to fill them from a stored row, change them, and
' write them back with ModificarEncabezado. Eliminar annuls a return in three steps. First, for
' each detail line it writes an inventory history row and adds the line's quantity to the Ventas
' value of the matching Movimientos record. Then it calls CuentasxCobrar.Eliminar, and finally it
' flags the header as annulled instead of deleting it. The listing functions return DataTable
' copies of query results.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DevolucionVentas

    ''' <summary>
    ''' Backing fields for plain get/set properties with no validation, so values reach the table
    ''' exactly as set. Numero is the key that ModificarEncabezado, CargarEncabezado,
    ''' ValidarExistencia and Eliminar look rows up by.
    ''' </summary>
    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Fecha As Date
    Private _Nit As String
    Private _Vendedor As String
    Private _Factura As String
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _ReteFuente As Decimal
    Private _CodigoRetencion As String
    Private _Iva As Decimal
    Private _Bodega As String
    Private _Espera As Integer
    Private _AnticipoIva As Decimal
    Private _RetencionIca As Decimal
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    ''' <summary>
    ''' Stored in and read from the s_TRASLADO_PYG column, not a column named after the property.
    ''' </summary>
    Private _TrasladoGM As Integer
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
    Private _NoCartera As Integer

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Numero As String)
            _Numero = Numero
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Mes As String)
            _Mes = Mes
        End Set
    End Property
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Anulado As Boolean)
            _Anulado = Anulado
        End Set
    End Property
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Fecha As Date)
            _Fecha = Fecha
        End Set
    End Property
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Nit As String)
            _Nit = Nit
        End Set
    End Property
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Vendedor As String)
            _Vendedor = Vendedor
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Valor As Decimal)
            _Valor = Valor
        End Set
    End Property
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Descuento As Decimal)
            _Descuento = Descuento
        End Set
    End Property
    Public Property ReteFuente() As Decimal
        Get
            Return _ReteFuente
        End Get
        Set(ByVal ReteFuente As Decimal)
            _ReteFuente = ReteFuente
        End Set
    End Property
    Public Property CodigoRetencion() As String
        Get
            Return _CodigoRetencion
        End Get
        Set(ByVal CodigoRetencion As String)
            _CodigoRetencion = CodigoRetencion
        End Set
    End Property
    Public Property AnticipoIva() As Decimal
        Get
            Return _AnticipoIva
        End Get
        Set(ByVal AnticipoIva As Decimal)
            _AnticipoIva = AnticipoIva
        End Set
    End Property
    Public Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal Iva As Decimal)
            _Iva = Iva
        End Set
    End Property
    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Factura As String)
            _Factura = Factura
        End Set
    End Property
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Bodega As String)
            _Bodega = Bodega
        End Set
    End Property
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Espera As Integer)
            _Espera = Espera
        End Set
    End Property
    Public Property RetencionIca() As Decimal
        Get
            Return _RetencionIca
        End Get
        Set(ByVal RetencionIca As Decimal)
            _RetencionIca = RetencionIca
        End Set
    End Property
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal FechaCreacion As Date)
            _FechaCreacion = FechaCreacion
        End Set
    End Property
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal ClaveUsuario As String)
            _ClaveUsuario = ClaveUsuario
        End Set
    End Property
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal TrasladoGM As Integer)
            _TrasladoGM = TrasladoGM
        End Set
    End Property
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal NumeroDocumentoEspera As String)
            _NumeroDocumentoEspera = NumeroDocumentoEspera
        End Set
    End Property
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Zona As String)
            _Zona = Zona
        End Set
    End Property
    Public Property NoCartera() As Integer
        Get
            Return _NoCartera
        End Get
        Set(ByVal NoCartera As Integer)
            _NoCartera = NoCartera
        End Set
    End Property

    ''' <summary>
    ''' Copies every field, Numero included, into a new row, so the caller chooses the key;
    ''' ValidarExistencia can be used first to see whether that number is already stored.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        With Devoluciones
            ' AddNew creates the current row that the following assignments fill; without it the
            ' fresh entity has no row to write to.
            .AddNew() 'Adicionamos un nuevo registro
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Factura = _Factura
            .Vendedor = _Vendedor
            .Codigoretencion = _CodigoRetencion
            .Valor = _Valor
            .Descuento = _Descuento
            .Retefuente = _ReteFuente
            .Anticipoiva = _AnticipoIva
            .Iva = _Iva
            .Bodega = _Bodega
            .Espera = _Espera
            .Retencionica = _RetencionIca
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .s_TRASLADO_PYG = _TrasladoGM
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Nocartera = _NoCartera
            .Save() 'Logica para Determinar si inserta o modifica
        End With
    End Sub

    ''' <summary>
    ''' Overwrites every column except the key with the current fields, so a field never set sends
    ''' its default (Nothing, 0, False or Date.MinValue). Load the row with CargarEncabezado before
    ''' changing properties and calling this.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        With Devoluciones
            ' The argument only locates the row; _Numero is not written, so the key itself cannot
            ' be changed here.
            .LoadByPrimaryKey(Numero)
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Codigoretencion = _CodigoRetencion
            .Vendedor = _Vendedor
            .Factura = _Factura
            .Valor = _Valor
            .Descuento = _Descuento
            .Retefuente = _ReteFuente
            .Anticipoiva = _AnticipoIva
            .Iva = _Iva
            .Bodega = _Bodega
            .Espera = _Espera
            .Retencionica = _RetencionIca
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .s_TRASLADO_PYG = _TrasladoGM
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Nocartera = _NoCartera
            .Save() 'Logica para Determinar si modifica o inserta
        End With
    End Sub

    ''' <summary>
    ''' Annuls the return identified by Referencia; Usuario is recorded on each history row written
    ''' for its detail lines.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String, Usuario As String)
        'Modificamos el kardex
        Dim Transacion As New Transacciones
        Dim Dev As New TBLDEVOLUCIONVENTAS
        Dim Detalle As New TBLDETALLESDEVOLUCIONVENTAS
        Dim Kar As New TBLMOVIMIENTOS
        Dim Mov As Movimientos
        Dim Cx As New CuentasxCobrar
        Dim InvH As Movimientos
        Dim HisInv As HistorialMovimientos
        With Dev
            ' The header is loaded first because the loop reads Dev.Numero, Dev.Bodega and Dev.Mes
            ' for every detail line.
            .LoadByPrimaryKey(Referencia)
        End With
        With Detalle
            .Where.Numero.Value = Referencia
            ' Ordering by id ascending makes the history rows follow the order in which the detail
            ' lines were stored.
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        ' Mov is created once and reused for all lines; each pass calls its ValidarExistencia with
        ' that line's keys before Ventas is read.
        Mov = New Movimientos
        ' Do...Loop While runs the body before MoveNext is tested, so it is entered only when the
        ' return has a detail line.
        If Detalle.RowCount > 0 Then
        Do
            ' Fresh objects each pass so every detail line gets its own history row with no values
            ' left from the previous line.
            InvH = New Movimientos
            HisInv = New HistorialMovimientos
            With HisInv
                .Usuario = Usuario
                .Numero = Dev.Numero
                .Fecha = Date.Now
                ' Fixed codes written unchanged on every history row this method produces.
                .Modulo = 9
                .Proceso = 4
                .Referencia = Detalle.Referencia
                .Bodega = Dev.Bodega
                ' The starting balance comes from the kardex only when a Movimientos record exists
                ' for this bodega, month, cost centre and reference; otherwise it is 0.
                If InvH.ValidarExistencia(Dev.Bodega, Dev.Mes, Detalle.Ccostos, Detalle.Referencia) = True Then
                    .SaldoInicial = Kar.CargarKardexSaldosPorBodegaB(Dev.Mes, Detalle.Referencia, Dev.Bodega)
                Else
                    .SaldoInicial = 0
                End If
                .Suma = 0
                .Resta = Detalle.Cantidad
                ' Example: SaldoInicial 10 and Cantidad 3 give Resta 3 and SaldoFinal 7; with no
                ' matching record and Cantidad 5, SaldoFinal is -5.
                .SaldoFinal = .SaldoInicial - Detalle.Cantidad
                .Insertar()
            End With
            ' Only lines with a matching Movimientos record change it: Ventas 20 plus Cantidad 3
            ' becomes 23, saved under the same four keys. Lines without one still get a history
            ' row.
            If Mov.ValidarExistencia(Dev.Bodega, Dev.Mes, Detalle.Ccostos, Detalle.Referencia) = True Then
                Mov.Ventas = Mov.Ventas + Detalle.Cantidad
                Mov.Modificar(Dev.Bodega, Dev.Mes, Detalle.Ccostos, Detalle.Referencia)
            End If
        Loop While Detalle.MoveNext
        End If
        Cx.Eliminar(Referencia, Mes)
        'Anulamos el dorumento
        With Dev
            ' Only Anulado changes, so the row stays in the table; ValidarExistencia still returns
            ' True for it and ListarTodos still lists it.
            .LoadByPrimaryKey(Referencia)
            .Anulado = 1
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when loading by key yields at least one row; annulled returns count as existing.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        Devoluciones.LoadByPrimaryKey(Numero) 'Buscamos el registro enviado
        If Devoluciones.RowCount > 0 Then 'Indica cuantos resultados hay
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns every return, annulled ones included, ordered by numero descending. ToTable builds a
    ''' separate DataTable, so edits to it do not reach the entity.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        With Devoluciones
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Despite the parameter name, this is an exact match on the Nit column.
    ''' </summary>
    Public Function ListarPorNit(ByVal Numero As String) As DataTable
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        With Devoluciones
            .Where.Nit.Value = Numero 'Definimos el campo por el cual vamos a realizar la busqueda
            .Where.Nit.Operator = WhereParameter.Operand.Equal 'Definimos el operador
            .Query.AddOrderBy("nit", WhereParameter.Dir.ASC)
            .Query.Load() 'Cargamos la informacion
            Return .DefaultView.ToTable() 'Devolvemos los datos
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        With Devoluciones
            ' Wrapping the text in % turns this into a contains search: "45" becomes "%45%",
            ' matching 45, 1450 or A-045.
            .Where.Numero.Value = String.Format("%{0}%", Numero) 'Definimos el campo por el cual vamos a realizar la busqueda
            .Where.Numero.Operator = WhereParameter.Operand.[Like] 'Definimos el operador
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load() 'Cargamos la informacion
            Return .DefaultView.ToTable() 'Devolvemos los datos
        End With
    End Function

    ''' <summary>
    ''' The reverse mapping of InsertarEncabezado: after this the properties describe the stored
    ''' row, and ModificarEncabezado can write them back with changes.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Devoluciones As New TBLDEVOLUCIONVENTAS 'Definimos la CapaDatos
        With Devoluciones
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _Factura = .Factura
            _Vendedor = .Vendedor
            _CodigoRetencion = .Codigoretencion
            _Valor = .Valor
            _Descuento = .Descuento
            _ReteFuente = .Retefuente
            _AnticipoIva = .Anticipoiva
            _Iva = .Iva
            _Bodega = .Bodega
            _Espera = .Espera
            _RetencionIca = .Retencionica
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _TrasladoGM = .s_TRASLADO_PYG
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _NoCartera = .Nocartera
        End With
    End Sub
End Class
