' Defines three classes that move adjustment documents between in-memory fields and database
' tables through dOOdads table objects: EntradasAjustes for header rows keyed by Numero, and
' DetallesEntradasAjustes and DetallesSalidasAjustes for detail rows keyed by Id and linked to a
' header by Numero. Each class keeps one record's values in private fields. Callers set properties
' before InsertarDetalle, InsertarEncabezado or Modificar, and the Cargar methods overwrite those
' fields from a stored row. Deletion is deferred: ids are queued with AgregarDetalleEliminar and
' removed later by Eliminar. For entry details, Eliminar also reads the header's Bodega and Mes
' and lowers EntradasEspeciales in Movimientos by the row's Cantidad before deleting it.
Imports System.Data
Imports CapaDatos
Imports MyGeneration.dOOdads

''' <summary>
''' Holds one entry-adjustment detail row in fields shared by CargarDetalle, InsertarDetalle,
''' Modificar and Eliminar. Eliminar calls CargarDetalle on this same instance, so any values set on
''' the properties beforehand are replaced by the last deleted row.
''' </summary>
Public Class DetallesEntradasAjustes
    Private _Id As Integer
    Private _Numero As String
    Private _Anulado As Integer
    Private _Referencia As String
    Private _Descripcion As String
    Private _Saldo As Decimal
    Private _Cantidad As Decimal
    Private _Ccostos As String
    Private _Valor As Decimal
    Private _TarifaIva As Decimal
    Private _Serie As String
    Private _Rollo As Integer
    Private _Observacion As String
    Private _Factura As String
    Private _Ensamblado As Integer
    Private _Descuento As Decimal
    ''' <summary>
    ''' Ids waiting for deletion. A VB Collection accepts duplicates, and nothing here filters them.
    ''' Eliminar reads the items back as strings, converts them with CInt, and empties the
    ''' collection once the loop ends.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Returns the live collection rather than a copy, so callers can inspect it or change it
    ''' directly before Eliminar runs.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only queues the id. The database is not touched until Eliminar is called.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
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
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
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
    Public Property Saldo() As Decimal
        Get
            Return _Saldo
        End Get
        Set(ByVal value As Decimal)
            _Saldo = value
        End Set
    End Property
    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property
    Public Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property
    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property
    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal value As String)
            _Factura = value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property
    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property
    Public Property Rollo() As Integer
        Get
            Return _Rollo
        End Get
        Set(ByVal value As Integer)
            _Rollo = value
        End Set
    End Property

    ''' <summary>
    ''' Opens a fresh table object, adds a new row and copies every field except _Id into it before
    ''' saving. The generated key is not read back, so _Id keeps whatever value it had before.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim oDetallesEntradasAjustes As New TblDetallesEntradasAjustes()
        With oDetallesEntradasAjustes
            .AddNew()
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .SALDO = _Saldo
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .FACTURA = _Factura
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .OBSERVACION = _Observacion
            .CCOSTOS = _Ccostos
            .SERIE = _Serie
            .ROLLO = _Rollo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the detail rows whose NUMERO equals the argument, sorted by ID ascending.
    ''' DefaultView.ToTable returns a new DataTable, so edits to the result do not flow back to the
    ''' table object.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim oDetallesEntradasAjustes As New TblDetallesEntradasAjustes
        With oDetallesEntradasAjustes
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Loads one row by primary key and copies all of its columns, including ID, into the fields.
    ''' This is what makes the properties reflect a stored row before Eliminar uses them.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim oDetallesEntradasAjustes As New TblDetallesEntradasAjustes
        With oDetallesEntradasAjustes
            .LoadByPrimaryKey(Id)
            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Saldo = .SALDO
            _Cantidad = .CANTIDAD
            _Descuento = .DESCUENTO
            _TarifaIva = .TARIFAIVA
            _Factura = .FACTURA
            _Ensamblado = .ENSAMBLADO
            _Anulado = .ANULADO
            _Observacion = .OBSERVACION
            _Ccostos = .CCOSTOS
            _Serie = .SERIE
            _Rollo = .ROLLO
        End With
    End Sub
    ''' <summary>
    ''' The row to overwrite comes from the Id argument, not from _Id. Every column except ID is
    ''' replaced with the current field values, so fields never set keep their defaults and
    ''' overwrite the stored values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim oDetallesEntradasAjustes As New TblDetallesEntradasAjustes
        With oDetallesEntradasAjustes
            .LoadByPrimaryKey(Id)
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .SALDO = _Saldo
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .FACTURA = _Factura
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .OBSERVACION = _Observacion
            .CCOSTOS = _Ccostos
            .SERIE = _Serie
            .ROLLO = _Rollo
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' For each queued id, the method first loads the detail so that Numero, Ccostos, Referencia
    ''' and Cantidad are available. It then loads the header to get Bodega and Mes. If a Movimientos
    ''' record exists for those four keys, it subtracts Cantidad from that record and saves it. Only
    ''' after that is the detail row deleted. The steps must run in this order, because the movement
    ''' keys come from the row being removed.
    ''' </summary>
    Public Sub Eliminar()
        ' The loop variable is typed String even though the items are Integers, so each id is
        ' converted to text here and back with CInt below.
        For Each Id As String In _DetallesEliminados
            Dim oDetallesEntradasAjustes As New TblDetallesEntradasAjustes
            With oDetallesEntradasAjustes
                Dim oEntradasAjustes As New EntradasAjustes
                Dim oMovimientos As New Movimientos
                ' Overwrites this instance's fields with the row being deleted. The Numero,
                ' Ccostos, Referencia and Cantidad properties read below depend on this call.
                CargarDetalle(CInt(Id))
                ' Uses the Numero that CargarDetalle just loaded to find the header, whose Bodega
                ' and Mes select the movement record.
                oEntradasAjustes.CargarEncabezado(Numero)
                If oMovimientos.ValidarExistencia(oEntradasAjustes.Bodega, oEntradasAjustes.Mes, Ccostos, Referencia) = True Then
                    ' Lowers the EntradasEspeciales value held by oMovimientos after
                    ' ValidarExistencia by this row's quantity. For example, 50 minus a Cantidad
                    ' of 12 leaves 38, which Modificar then writes for the same Bodega, Mes,
                    ' Ccostos and Referencia.
                    oMovimientos.EntradasEspeciales = oMovimientos.EntradasEspeciales - Cantidad
                    oMovimientos.Modificar(oEntradasAjustes.Bodega, oEntradasAjustes.Mes, Ccostos, Referencia)
                End If
                ' CargarDetalle used its own table object, so the row is loaded again into this
                ' object in order to mark it deleted and save that deletion.
                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Runs only after every id has been processed. If an exception leaves the loop early, the
        ' ids already deleted stay queued along with the rest.
        _DetallesEliminados.Clear()
    End Sub
End Class
''' <summary>
''' Holds one adjustment header, identified by Numero, which is the primary key passed to
''' LoadByPrimaryKey. DetallesEntradasAjustes.Eliminar uses its Bodega and Mes.
''' </summary>
Public Class EntradasAjustes
    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Fecha As Date
    Private _Espera As Integer
    Private _Observaciones As String
    Private _Bodega As String
    Private _CuentaCredito As String
    Private _CuentaDebito As String
    Private _Valor As Decimal
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    Private _TrasladoGM As Integer
    Private _CodigoProd As String
    Private _PlanProd As Decimal
    Private _NumeroDocumentoEspera As String
    Private _Zona As String

    Public Sub New()
    End Sub

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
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
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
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
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property
    Public Property CuentaCredito() As String
        Get
            Return _CuentaCredito
        End Get
        Set(ByVal value As String)
            _CuentaCredito = value
        End Set
    End Property
    Public Property CuentaDebito() As String
        Get
            Return _CuentaDebito
        End Get
        Set(ByVal value As String)
            _CuentaDebito = value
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
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal value As Integer)
            _Espera = value
        End Set
    End Property
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As Date)
            _FechaCreacion = value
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
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal value As Integer)
            _TrasladoGM = value
        End Set
    End Property
    Public Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal value As String)
            _CodigoProd = value
        End Set
    End Property
    Public Property PlanProd() As Decimal
        Get
            Return _PlanProd
        End Get
        Set(ByVal value As Decimal)
            _PlanProd = value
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
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal value As String)
            _NumeroDocumentoEspera = value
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
    ''' <summary>
    ''' Adds a new header row from every field, including Numero. TrasladoGM is stored in the
    ''' TRASLADO_PYG column and NumeroDocumentoEspera in NUM_DOC_ESPERA.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim oEntradasAjustes As New TblEntradasAjustes
        With oEntradasAjustes
            .AddNew()
            .NUMERO = _Numero
            .MES = _Mes
            .ANULADO = _Anulado
            .FECHA = _Fecha
            .VALOR = _Valor
            .BODEGA = _Bodega
            .CUENTACREDITO = _CuentaCredito
            .CUENTADEBITO = _CuentaDebito
            .OBSERVACIONES = _Observaciones
            .ESPERA = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .CODIGOPROD = _CodigoProd
            .PLANPROD = _PlanProd
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Loads the header named by the Numero argument and overwrites its columns from the fields.
    ''' NUMERO is not reassigned, so the key stays the same.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim oEntradasAjustes As New TblEntradasAjustes
        With oEntradasAjustes
            .LoadByPrimaryKey(Numero)
            ' MES is set to its own loaded value, so _Mes is never written here and the stored
            ' month stays as it was loaded.
            .MES = .MES
            .ANULADO = _Anulado
            .FECHA = _Fecha
            .VALOR = _Valor
            .BODEGA = _Bodega
            .CUENTACREDITO = _CuentaCredito
            .CUENTADEBITO = _CuentaDebito
            .ESPERA = _Espera
            .OBSERVACIONES = _Observaciones
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .CODIGOPROD = _CodigoProd
            .PLANPROD = _PlanProd
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Returns True when loading by the given Numero produces at least one row, and False
    ''' otherwise.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim oEntradasAjustes As New TblEntradasAjustes
        With oEntradasAjustes
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
    ''' <summary>
    ''' Returns every header row as a new DataTable, sorted by NUMERO in descending order.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim oEntradasAjustes As New TblEntradasAjustes
        With oEntradasAjustes
            .Query.AddOrderBy("NUMERO", WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Wraps the argument in % wildcards for a LIKE match, so any NUMERO that contains it is
    ''' returned. For example, "12" matches "0012" and "1205". An empty argument becomes "%%", which
    ''' matches every non-null NUMERO. Results are sorted by NUMERO in ascending order.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim oEntradasAjustes As New TblEntradasAjustes
        With oEntradasAjustes
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            .Where.NUMERO.Operator = WhereParameter.Operand.[Like]
            .Query.AddOrderBy("NUMERO", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Fills every field from the header row with the given Numero.
    ''' DetallesEntradasAjustes.Eliminar calls this to obtain Bodega and Mes before it adjusts
    ''' movements.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim oEntradasAjustes As New TblEntradasAjustes
        With oEntradasAjustes
            .LoadByPrimaryKey(Numero)
            _Numero = .NUMERO
            _Mes = .MES
            _Anulado = .ANULADO
            _Fecha = .FECHA
            _Valor = .VALOR
            _Bodega = .BODEGA
            _Espera = .ESPERA
            _CuentaCredito = .CUENTACREDITO
            _CuentaDebito = .CUENTADEBITO
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _TrasladoGM = .TRASLADO_PYG
            _CodigoProd = .CODIGOPROD
            _PlanProd = .PLANPROD
            _Observaciones = .OBSERVACIONES
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
        End With
    End Sub
End Class
''' <summary>
''' Holds one exit-adjustment detail row using the same field-buffer pattern as the entry details.
''' Serie, Observacion and Factura have properties here, but no method in this class reads them from
''' or writes them to the table. Eliminar here does not touch Movimientos.
''' </summary>
Public Class DetallesSalidasAjustes
    Private _Id As Integer
    ''' <summary>
    ''' Numero is an Integer in this class, while CargarDetalles below takes the header number as a
    ''' String.
    ''' </summary>
    Private _Numero As Integer
    Private _Anulado As Integer
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _Ccostos As String
    Private _Valor As Decimal
    Private _TarifaIva As Decimal
    Private _Serie As String
    Private _Observacion As String
    Private _Factura As String
    Private _Ensamblado As Integer
    Private _Descuento As Decimal
    ''' <summary>
    ''' Ids queued by AgregarDetalleEliminar. They are consumed and then cleared by Eliminar, in the
    ''' same way as in the entry details.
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
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Numero() As Integer
        Get
            Return _Numero
        End Get
        Set(ByVal value As Integer)
            _Numero = value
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
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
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
    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property
    Public Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property
    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property
    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal value As String)
            _Factura = value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property
    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row with NUMERO, REFERENCIA, DESCRIPCION, VALOR, CANTIDAD, DESCUENTO, TARIFAIVA,
    ''' ENSAMBLADO, ANULADO and CCOSTOS. The Serie, Observacion and Factura fields are not stored,
    ''' and the new ID is not read back.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim oDetallesSalidasAjustes As New TblDetallesSalidasAjustes()
        With oDetallesSalidasAjustes
            .AddNew()
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .CCOSTOS = _Ccostos
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Passes the String argument straight to the NUMERO equality filter, then returns the matching
    ''' rows sorted by ID ascending as a new DataTable.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim oDetallesSalidasAjustes As New TblDetallesSalidasAjustes
        With oDetallesSalidasAjustes
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Copies only the persisted columns into the fields. Serie, Observacion and Factura keep
    ''' whatever values they held before the call.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim oDetallesSalidasAjustes As New TblDetallesSalidasAjustes
        With oDetallesSalidasAjustes
            .LoadByPrimaryKey(Id)
            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Cantidad = .CANTIDAD
            _Descuento = .DESCUENTO
            _TarifaIva = .TARIFAIVA
            _Ensamblado = .ENSAMBLADO
            _Anulado = .ANULADO
            _Ccostos = .CCOSTOS
        End With
    End Sub
    ''' <summary>
    ''' Overwrites the row chosen by the Id argument with the same column set that InsertarDetalle
    ''' writes. _Id is ignored.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim oDetallesSalidasAjustes As New TblDetallesSalidasAjustes
        With oDetallesSalidasAjustes
            .LoadByPrimaryKey(Id)
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .CCOSTOS = _Ccostos
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Deletes each queued row by primary key and then empties the queue. No header or movement
    ''' record is read or changed here.
    ''' </summary>
    Public Sub Eliminar()
        ' Each Integer id is turned into a String by the loop variable and converted back with
        ' CInt for the lookup.
        For Each Id As String In _DetallesEliminados
            Dim oDetallesSalidasAjustes As New TblDetallesSalidasAjustes
            With oDetallesSalidasAjustes
                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        _DetallesEliminados.Clear()
    End Sub
End Class
