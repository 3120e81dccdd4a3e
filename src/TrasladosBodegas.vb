' Keeps one warehouse-transfer header in memory and moves it to and from the TBLTRASLADOSBODEGAS
' table through the CapaDatos data classes. Callers either fill the properties and call
' InsertarEncabezado, or call CargarEncabezado to pull a stored header into the fields, change
' them and call ModificarEncabezado. Eliminar does not delete the header. It walks the transfer's
' detail rows, writes offsetting kardex history for the source and destination warehouses, adjusts
' the stored movement totals and then flags the header as annulled. ValidarExistencia and the two
' listing functions query the same table without touching the instance fields.
Imports System.Data.SqlClient
Imports CapaDatos
Public Class TrasladosBodegas

    'Tabla Encabezado
    Private _Numero As String
    Private _Mes As String
    ''' <summary>
    ''' Eliminar sets this column to 1 once the transfer's stock effect has been reversed, and
    ''' CargarEncabezado reads it back into this field.
    ''' </summary>
    Private _Anulado As Boolean
    Private _Fecha As Date
    Private _BodegaHacia As String
    ''' <summary>
    ''' Backs both the Observaciones and Descuento properties, so a value set through one is read
    ''' back through the other.
    ''' </summary>
    Private _Observaciones As String
    Private _Bodega As String
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    ''' <summary>
    ''' Held here as TrasladoGM but written to and read from the TRASLADO_PYG column.
    ''' </summary>
    Private _TrasladoGM As Integer
    Private _Nit As String
    Private _Espera As Integer
    ''' <summary>
    ''' Stored in the NUM_DOC_ESPERA column next to the ESPERA value kept in _Espera.
    ''' </summary>
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
    Private _Valor As Decimal
    Private _Documento As String

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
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

    Public Property BodegaHacia() As String
        Get
            Return _BodegaHacia
        End Get
        Set(ByVal Value As String)
            _BodegaHacia = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no field of its own and shares _Observaciones with the Observaciones property.
    ''' </summary>
    Public Property Descuento() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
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


    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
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

    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property
    'Métodos Encabezado
    Public Sub InsertarEncabezado()
        ' AddNew starts a fresh row and every column, Numero included, comes from the fields.
        ' Numero is the key LoadByPrimaryKey uses elsewhere, so call ValidarExistencia first to
        ' avoid inserting a number that is already stored.
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS
        With TBLTRASLADOSBODEGAS

            .AddNew()
            .Numero = _Numero
            .ESPERA = _Espera
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .NIT = _Nit
            .Bodega = _Bodega
            .Bodegahacia = _BodegaHacia
            .Observaciones = _Observaciones
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .VALOR = _Valor
            .DOCUMENTO = Documento

            ' Nothing reaches the table until Save runs. The assignments above only fill the
            ' in-memory row.
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Finds the stored header by the Numero argument, not by the _Numero field, so the key column
    ''' is never rewritten. Every other column is overwritten from the fields, so load them first
    ''' with CargarEncabezado, or columns the caller did not set get replaced by empty values.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS
        With TBLTRASLADOSBODEGAS

            .LoadByPrimaryKey(Numero)
            .ESPERA = _Espera
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Bodegahacia = _BodegaHacia
            .Observaciones = _Observaciones
            .NIT = _Nit
            .Bodega = _Bodega
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .VALOR = _Valor
            .DOCUMENTO = Documento
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Annuls a transfer by undoing its stock effect line by line and then setting Anulado. The
    ''' month used throughout comes from the stored header, not from the Mes argument.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String, ByVal Mes As String)

        Dim Transaccion As New Transacciones
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS
        Dim TBLDETALLESTRASLADOSBODEGAS As New TBLDETALLESTRASLADOSBODEGAS

        Dim TBLMOVIMIENTOS As New TBLMOVIMIENTOS

        Dim ctaxcob As New CuentasxCobrar

        ' The loaded header supplies the user, the source warehouse (Bodega), the destination
        ' warehouse (Bodegahacia) and the month for every kardex entry written below.
        TBLTRASLADOSBODEGAS.LoadByPrimaryKey(Numero)

        With TBLDETALLESTRASLADOSBODEGAS
            .Where.Numero.Value = Numero
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            ' Loads the detail rows of this transfer in ascending id order, so history entries are
            ' written in the order the lines were entered.
            .Query.Load("AND")
            Dim MovimientosB As New Movimientos
            ' Do ... Loop While runs its body once before it tests MoveNext. This guard keeps an
            ' empty detail set from ever reaching the body.
            If .RowCount > 0 Then
            Do
                'INVENTARIO INICIAL
                Dim Actualizarinventario As New Movimientos
                ' A new pair of history objects is created for every detail row, one per
                ' warehouse, so each Insertar writes its own entry.
                Dim HistorialMovimientosU As New HistorialMovimientos
                ' OJO AQUI (SI SE COLOCA DOS VECES CONSUMO LA VARIABLE)
                Dim HistorialMovimientosK As New HistorialMovimientos
                ' Entry for the source warehouse. The transfer had taken stock out of Bodega, so
                ' annulling puts the line's Cantidad back as a Suma.
                With HistorialMovimientosU
                    .Usuario = TBLTRASLADOSBODEGAS.CLAVEUSUARIO
                    .Numero = TBLTRASLADOSBODEGAS.Numero
                    .Fecha = Date.Now()
                    .Modulo = ModulosKardex.Inventario
                    .Proceso = ProcesosKardex.TrasladosBodegas
                    .Referencia = TBLDETALLESTRASLADOSBODEGAS.Referencia
                    .Bodega = TBLTRASLADOSBODEGAS.Bodega

                    ' Existence is checked on the source warehouse, month, Ccostos and reference.
                    ' When no movement record matches, the opening balance is taken as 0.
                    If Actualizarinventario.ValidarExistencia(TBLTRASLADOSBODEGAS.Bodega, TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.Ccostos, TBLDETALLESTRASLADOSBODEGAS.Referencia) = True Then
                        .SaldoInicial = TBLMOVIMIENTOS.CargarKardexSaldosPorBodegaB(TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.Referencia, TBLTRASLADOSBODEGAS.Bodega)
                    Else
                        .SaldoInicial = 0
                    End If

                    .Suma = TBLDETALLESTRASLADOSBODEGAS.Cantidad
                    .Resta = 0
                    ' Example: an opening balance of 10 and a Cantidad of 3 give Suma 3, Resta 0
                    ' and SaldoFinal 13.
                    .SaldoFinal = .SaldoInicial + TBLDETALLESTRASLADOSBODEGAS.Cantidad
                    .Insertar()
                End With

                'ACTUALIZAR KARDEX
                If MovimientosB.ValidarExistencia(TBLTRASLADOSBODEGAS.Bodega, TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.Ccostos, TBLDETALLESTRASLADOSBODEGAS.Referencia) = True Then
                    ' Ventas is read from MovimientosB right after the existence check on the same
                    ' four keys and reduced by the line quantity, then Modificar writes it back
                    ' under those keys. When the check fails, no movement total is changed.
                    MovimientosB.Ventas = MovimientosB.Ventas - (TBLDETALLESTRASLADOSBODEGAS.Cantidad)
                    MovimientosB.Modificar(TBLTRASLADOSBODEGAS.Bodega, TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.Ccostos, TBLDETALLESTRASLADOSBODEGAS.Referencia)
                End If
                'BODEGA
                With HistorialMovimientosK
                    .Usuario = TBLTRASLADOSBODEGAS.CLAVEUSUARIO
                    .Numero = TBLTRASLADOSBODEGAS.Numero
                    .Fecha = Date.Now()
                    .Modulo = ModulosKardex.Inventario
                    .Proceso = ProcesosKardex.TrasladosBodegas
                    .Referencia = TBLDETALLESTRASLADOSBODEGAS.Referencia
                    ' Entry for the destination warehouse. It uses Bodegahacia and CcostosDesde
                    ' where the source entry used Bodega and Ccostos.
                    .Bodega = TBLTRASLADOSBODEGAS.Bodegahacia
                    'Inventarioinicial BODEGA
                    If Actualizarinventario.ValidarExistencia(TBLTRASLADOSBODEGAS.Bodegahacia, TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.CcostosDesde, TBLDETALLESTRASLADOSBODEGAS.Referencia) = True Then
                        .SaldoInicial = Actualizarinventario.CargarKardexSaldosPorBodegaB(TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.Referencia, TBLTRASLADOSBODEGAS.Bodegahacia)
                    Else
                        .SaldoInicial = 0
                    End If

                    .Suma = 0
                    .Resta = TBLDETALLESTRASLADOSBODEGAS.Cantidad
                    ' Example: an opening balance of 10 and a Cantidad of 3 give Suma 0, Resta 3
                    ' and SaldoFinal 7, the mirror of the source entry.
                    .SaldoFinal = .SaldoInicial - (TBLDETALLESTRASLADOSBODEGAS.Cantidad)
                    .Insertar()
                End With

                'ACTUALIZAR KARDEX
                If MovimientosB.ValidarExistencia(TBLTRASLADOSBODEGAS.Bodegahacia, TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.CcostosDesde, TBLDETALLESTRASLADOSBODEGAS.Referencia) = True Then
                    ' On the destination side the line quantity comes out of EntradasEspeciales
                    ' rather than Ventas.
                    MovimientosB.EntradasEspeciales = MovimientosB.EntradasEspeciales - (TBLDETALLESTRASLADOSBODEGAS.Cantidad)
                    MovimientosB.Modificar(TBLTRASLADOSBODEGAS.Bodegahacia, TBLTRASLADOSBODEGAS.Mes, TBLDETALLESTRASLADOSBODEGAS.CcostosDesde, TBLDETALLESTRASLADOSBODEGAS.Referencia)
                End If

            Loop While (.MoveNext())
            End If
        End With

        With TBLTRASLADOSBODEGAS
            ' The header is reloaded before Anulado is set, and the row stays in the table.
            ' ValidarExistencia therefore still returns True for an annulled number, and the
            ' listings still show it.
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Returns True when a header with exactly this Numero is stored, whether it is annulled or
    ''' not.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS

        TBLTRASLADOSBODEGAS.LoadByPrimaryKey(Numero)
        If TBLTRASLADOSBODEGAS.RowCount > 0 Then
            Return (True)
        End If
        Return (False)
    End Function

    Public Function ListarTodos() As DataTable
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS
        With TBLTRASLADOSBODEGAS
            ' Returns every header, annulled ones included, sorted by numero in descending order.
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load("AND")
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS
        With TBLTRASLADOSBODEGAS
            ' Partial match: the argument is wrapped as %value%, so "12" finds 12, 0120 and 512.
            ' An empty argument becomes %% and matches every non-null number.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Copies every stored column of the header into the fields, as the counterpart of
    ''' InsertarEncabezado. A following ModificarEncabezado writes the same values back unless the
    ''' caller edits them in between.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim TBLTRASLADOSBODEGAS As New TBLTRASLADOSBODEGAS
        With TBLTRASLADOSBODEGAS
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Espera = .ESPERA
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _BodegaHacia = .Bodegahacia
            _Observaciones = .Observaciones
            _Nit = .NIT
            _Bodega = .Bodega
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _TrasladoGM = .TRASLADO_PYG
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _Valor = .VALOR
            _Documento = .DOCUMENTO
        End With
    End Sub


End Class
