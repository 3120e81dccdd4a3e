' Two classes hold the header fields of a RecibosCaja document and a Remisiones document, and move
' them to and from the dOOdads table entities TBLRECIBOSCAJA and TBLREMISIONES. Callers either set
' properties and then call InsertarEncabezado or ModificarEncabezado, or call CargarEncabezado to
' fill the fields from a stored row. The private fields are each object's only state and persist
' between calls, because every method creates a fresh entity. Each Eliminar first undoes the
' effect of the detail lines on other records (CuentasxCobrar credits for receipts, Movimientos
' and a history entry for remisiones) and then flags the header as Anulado. Remisiones also has
' PorBD variants that point the entity at a per-company database named from configuration and
' Empresas data.
Imports MyGeneration.dOOdads
Imports CapaDatos
Imports System.Configuration

''' <summary>
''' Keeps one TBLRECIBOSCAJA header in private fields. No entity object survives past the method
''' that creates it, so a loaded object can be saved later with no open database state.
''' </summary>
Public Class RecibosCaja
    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Espera As Integer
    Private _Nit As String
    Private _Fecha As DateTime
    Private _Vendedor As String
    Private _Valor As Decimal
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    ''' <summary>
    ''' Exposed as a property, but no method of RecibosCaja reads or writes it. In Remisiones the
    ''' same field maps to TRASLADO_PYG.
    ''' </summary>
    Private _TrasladoGM As Integer
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
    Private _CuentaContable As String
    Private _Saldo As Decimal
    ''' <summary>
    ''' Only CargarEncabezado fills this field. Both save methods write 0 to IMPRIMIRSALDO instead
    ''' of this value.
    ''' </summary>
    Private _ImprimirSaldo As Integer
    Private _Documento As String

    Public Property Numero() As String
        Set(ByVal Value As String)
            _Numero = Value
        End Set
        Get
            Return _Numero
        End Get
    End Property
    Public Property Mes() As String
        Set(ByVal Value As String)
            _Mes = Value
        End Set
        Get
            Return _Mes
        End Get
    End Property
    Public Property Anulado() As Boolean
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
        Get
            Return _Anulado
        End Get
    End Property
    Public Property Fecha() As DateTime
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
        Get
            Return _Fecha
        End Get
    End Property
    Public Property Nit() As String
        Set(ByVal Value As String)
            _Nit = Value
        End Set
        Get
            Return _Nit
        End Get
    End Property
    Public Property Vendedor() As String
        Set(ByVal Value As String)
            _Vendedor = Value
        End Set
        Get
            Return _Vendedor
        End Get
    End Property
    Public Property Valor() As Decimal
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
        Get
            Return _Valor
        End Get
    End Property
    Public Property Espera() As Integer
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
        Get
            Return _Espera
        End Get
    End Property
    Public Property FechaCreacion() As Date
        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
        Get
            Return _FechaCreacion
        End Get
    End Property
    Public Property ClaveUsuario() As String
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
        Get
            Return _ClaveUsuario
        End Get
    End Property

    Public Property TrasladoGM() As Integer
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
        Get
            Return _TrasladoGM
        End Get
    End Property
    Public Property Saldo() As Decimal
        Set(ByVal Value As Decimal)
            _Saldo = Value
        End Set
        Get
            Return _Saldo
        End Get
    End Property

    Public Property ImprimirSaldo() As Integer
        Set(ByVal Value As Integer)
            _ImprimirSaldo = Value
        End Set
        Get
            Return _ImprimirSaldo
        End Get
    End Property


    Public Property CuentaContable() As String
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
        Get
            Return _CuentaContable
        End Get
    End Property
    Public Property NumeroDocumentoEspera() As String
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
        Get
            Return _NumeroDocumentoEspera
        End Get
    End Property

    Public Property Zona() As String
        Set(ByVal Value As String)
            _Zona = Value
        End Set
        Get
            Return _Zona
        End Get
    End Property
    Public Property Documento() As String
        Set(ByVal Value As String)
            _Documento = Value
        End Set
        Get
            Return _Documento
        End Get
    End Property

    ''' <summary>
    ''' Adds a new row and copies in every field except TrasladoGM and ImprimirSaldo. Numero should
    ''' be set first, since the other methods use it as the value passed to LoadByPrimaryKey. Any
    ''' exception from Save reaches the caller, because nothing here catches it.
    ''' </summary>
    Public Sub InsertarEncabezado()
        With New TBLRECIBOSCAJA
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .SALDO = _Saldo
            .Vendedor = _Vendedor
            ' Stored as 0 whatever the ImprimirSaldo property holds.
            .IMPRIMIRSALDO = 0
            .Valor = _Valor
            .Cuentacontable = _CuentaContable
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .DOCUMENTO = _Documento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose key is the argument and overwrites it from the fields. Numero and Mes
    ''' are not written, so the row keeps its stored month, and the argument, not the Numero
    ''' property, chooses the row.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        With New TBLRECIBOSCAJA
            .LoadByPrimaryKey(Numero)
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .SALDO = _Saldo
            .Vendedor = _Vendedor

            .IMPRIMIRSALDO = 0
            .Valor = _Valor
            .Cuentacontable = _CuentaContable
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion

            .CLAVEUSUARIO = _ClaveUsuario

            .NUM_DOC_ESPERA = _NumeroDocumentoEspera

            .ZONA = _Zona


            .DOCUMENTO = _Documento

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' For each detail line, loads the CuentasxCobrar header for that line's Factura in the given
    ''' month, lowers its Creditos by the line's Valor and saves it. Then it flags the receipt
    ''' header. Mes comes from the caller, not from the stored receipt, so a wrong month adjusts a
    ''' different CuentasxCobrar header.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String, ByVal Mes As String)
        Dim objCxC As New CuentasxCobrar
        Dim objDetalles As New TBLDETALLESRECIBOSCAJA
        Dim objRecibos As TBLRECIBOSCAJA
        With objDetalles
            .Where.Numero.Value = Numero
            ' The adjustments run in ascending Id order of the detail lines.
            .Query.AddOrderBy(TBLDETALLESRECIBOSCAJA.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        ' The Do body reads the current detail row before MoveNext is called, so this guard stops
        ' it from running on an empty result.
        If objDetalles.RowCount > 0 Then
        Do
            objCxC.CargarEncabezado(objDetalles.Factura, Mes)
            ' Example: Creditos of 500 and a detail Valor of 200 leave 300. A Factura named on two
            ' lines is loaded, reduced and saved once per line, so both amounts are taken off.
            objCxC.Creditos = objCxC.Creditos - objDetalles.Valor
            objCxC.ModificarEncabezado(objDetalles.Factura, Mes)
        Loop While objDetalles.MoveNext()
        End If

        ' The header row is kept and only its Anulado flag is set. The detail rows stay in place.
        objRecibos = New TBLRECIBOSCAJA
        With objRecibos
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New TBLRECIBOSCAJA
            .LoadByPrimaryKey(Numero)
            ' True when the key lookup returns at least one row, otherwise False.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns all rows sorted by Numero in descending order. ToTable hands back a new DataTable,
    ''' separate from the entity's own table.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        With New TBLRECIBOSCAJA
            .Query.AddOrderBy(TBLRECIBOSCAJA.ColumnNames.Numero, WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        With New TBLRECIBOSCAJA
            ' Wraps the text in % so Like matches it anywhere in Numero. For example, 12 finds 12,
            ' 0123 and 120. Rows come back in ascending Numero order.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLRECIBOSCAJA.ColumnNames.Numero, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        With New TBLRECIBOSCAJA
            ' The Nit goes to Like exactly as given, with no % added. It therefore matches only
            ' the same value unless the caller includes wildcards.
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLRECIBOSCAJA.ColumnNames.Nit, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies the stored row for Numero into every field except TrasladoGM. This is the only method
    ''' that fills ImprimirSaldo.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        With New TBLRECIBOSCAJA
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _CuentaContable = .Cuentacontable
            _Saldo = .SALDO
            _ImprimirSaldo = .IMPRIMIRSALDO
            _Vendedor = .Vendedor
            _Valor = .Valor
            _Espera = .Espera
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _Documento = .DOCUMENTO
        End With
    End Sub
    ''' <summary>
    ''' Returns whatever TBLRECIBOSCAJA's UltimoFacturaInsertada reports. This class adds no logic
    ''' of its own.
    ''' </summary>
    Public Function UltimaInsertada() As Integer
        Dim objRemisiones As New TBLRECIBOSCAJA
        Return objRemisiones.UltimoFacturaInsertada()
    End Function

    ''' <summary>
    ''' Passes the SQL text and table name to the entity unchanged and returns the table it builds.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim objRemisiones As New TBLRECIBOSCAJA
        Return objRemisiones.CargarDataTableGenerico(Sql, NombreTabla)
    End Function

    ''' <summary>
    ''' Delegates to the entity method of the same name with the given table name.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim objRemisiones As New TBLRECIBOSCAJA
        Return objRemisiones.NombreColumnasGenerico(NombreTabla)
    End Function
End Class
''' <summary>
''' Same pattern for TBLREMISIONES headers. It adds Vencimiento, Descuento, Iva, Bodega and
''' Observaciones, and stores TrasladoGM as TRASLADO_PYG.
''' </summary>
Public Class Remisiones
    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Fecha As DateTime
    Private _Nit As String
    Private _Vencimiento As DateTime
    Private _Vendedor As String
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _Iva As Decimal
    Private _Bodega As String
    Private _Espera As Integer
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    Private _TrasladoGM As Integer
    Private _NumeroDocumentoEspera As String
    Private _Zona As String
    Private _Observaciones As String
    Private _Documento As String

    Public Property Numero() As String
        Set(ByVal Value As String)
            _Numero = Value
        End Set
        Get
            Return _Numero
        End Get
    End Property
    Public Property Mes() As String
        Set(ByVal Value As String)
            _Mes = Value
        End Set
        Get
            Return _Mes
        End Get
    End Property
    Public Property Anulado() As Boolean
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
        Get
            Return _Anulado
        End Get
    End Property
    Public Property Fecha() As DateTime
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
        Get
            Return _Fecha
        End Get
    End Property
    Public Property Nit() As String
        Set(ByVal Value As String)
            _Nit = Value
        End Set
        Get
            Return _Nit
        End Get
    End Property
    Public Property Vencimiento() As DateTime
        Set(ByVal Value As DateTime)
            _Vencimiento = Value
        End Set
        Get
            Return _Vencimiento
        End Get
    End Property
    Public Property Vendedor() As String
        Set(ByVal Value As String)
            _Vendedor = Value
        End Set
        Get
            Return _Vendedor
        End Get
    End Property
    Public Property Valor() As Decimal
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
        Get
            Return _Valor
        End Get
    End Property
    Public Property Descuento() As Decimal
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
        Get
            Return _Descuento
        End Get
    End Property
    Public Property Iva() As Decimal
        Set(ByVal Value As Decimal)
            _Iva = Value
        End Set
        Get
            Return _Iva
        End Get
    End Property
    Public Property Bodega() As String
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
        Get
            Return _Bodega
        End Get
    End Property
    Public Property Espera() As Integer
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
        Get
            Return _Espera
        End Get
    End Property
    Public Property FechaCreacion() As Date
        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
        Get
            Return _FechaCreacion
        End Get
    End Property
    Public Property ClaveUsuario() As String
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
        Get
            Return _ClaveUsuario
        End Get
    End Property

    Public Property TrasladoGM() As Integer
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
        Get
            Return _TrasladoGM
        End Get
    End Property
    Public Property NumeroDocumentoEspera() As String
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
        Get
            Return _NumeroDocumentoEspera
        End Get
    End Property

    Public Property Zona() As String
        Set(ByVal Value As String)
            _Zona = Value
        End Set
        Get
            Return _Zona
        End Get
    End Property
    Public Property Observaciones() As String
        Set(ByVal Value As String)
            _Observaciones = Value
        End Set
        Get
            Return _Observaciones
        End Get
    End Property
    Public Property Documento() As String
        Set(ByVal Value As String)
            _Documento = Value
        End Set
        Get
            Return _Documento
        End Get
    End Property

    ''' <summary>
    ''' Adds a row holding every field. Numero is the value later passed to LoadByPrimaryKey to find
    ''' it again.
    ''' </summary>
    Public Sub InsertarEncabezado()
        With New TBLREMISIONES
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
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .TRASLADO_PYG = _TrasladoGM
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .OBSERVACIONES = _Observaciones
            .DOCUMENTO = _Documento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Unlike the RecibosCaja version, this also writes Mes. Only Numero is left unchanged, and the
    ''' argument chooses the row.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        With New TBLREMISIONES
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
            .TRASLADO_PYG = _TrasladoGM
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .ZONA = _Zona
            .OBSERVACIONES = _Observaciones
            .DOCUMENTO = _Documento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Walks the detail lines of the remision. Each line gets a HistorialMovimientos entry. Where a
    ''' Movimientos row exists for the header's Bodega and Mes and the line's Ccostos and
    ''' Referencia, its Ventas is lowered by the line's Cantidad. Finally the header's Anulado flag
    ''' is set.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim objTran As New Transacciones
        Dim objDocumentos As New TBLREMISIONES
        Dim objDetalles As New TBLDETALLESREMISIONES
        Dim objSaldos As New TBLMOVIMIENTOS

        ' The header is loaded before the loop because every history entry and every Movimientos
        ' lookup takes its Bodega, Mes, Numero and CLAVEUSUARIO from it.
        objDocumentos.LoadByPrimaryKey(Referencia)

        Dim objMovimientosNew As Movimientos
        With objDetalles
            .Where.Numero.Value = Referencia
            .Query.AddOrderBy(TBLDETALLESREMISIONES.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        ' One Movimientos object is used for all lines, while objMovimientosOld and the history
        ' object are created anew for each line.
        objMovimientosNew = New Movimientos
        Dim objMovimientosOld As Movimientos
        Dim objHistorialMovimientos As HistorialMovimientos

        If objDetalles.RowCount > 0 Then
        Do
            objMovimientosOld = New Movimientos
            objHistorialMovimientos = New HistorialMovimientos

            With objHistorialMovimientos
                .Usuario = objDocumentos.CLAVEUSUARIO
                .Numero = objDocumentos.Numero
                .Fecha = Date.Now
                ' Modulo and Proceso are stored as the strings "3" and "4".
                .Modulo = CStr(3)
                .Proceso = CStr(4)
                .Referencia = objDetalles.Referencia
                .Bodega = objDocumentos.Bodega
                ' The opening balance comes from the kardex for this month, reference and bodega
                ' only when a Movimientos row exists. Otherwise it starts at 0.
                If objMovimientosOld.ValidarExistencia(objDocumentos.Bodega, objDocumentos.Mes, objDetalles.Ccostos, objDetalles.Referencia) Then
                    .SaldoInicial = objSaldos.CargarKardexSaldosPorBodegaB(objDocumentos.Mes, objDetalles.Referencia, objDocumentos.Bodega)
                Else
                    .SaldoInicial = 0
                End If
                .Suma = objDetalles.Cantidad
                .Resta = 0
                ' The line quantity is recorded as an addition. For example, an opening balance of
                ' 10 and a Cantidad of 4 give a SaldoFinal of 14.
                .SaldoFinal = .SaldoInicial + objDetalles.Cantidad
                .Insertar()
            End With


            ' When no Movimientos row matches, the line still gets its history entry, but no
            ' Ventas value changes.
            If objMovimientosNew.ValidarExistencia(objDocumentos.Bodega, objDocumentos.Mes, objDetalles.Ccostos, objDetalles.Referencia) Then
                objMovimientosNew.Ventas -= objDetalles.Cantidad
                objMovimientosNew.Modificar(objDocumentos.Bodega, objDocumentos.Mes, objDetalles.Ccostos, objDetalles.Referencia)
            End If
        Loop While objDetalles.MoveNext()
        End If

        With objDocumentos
            ' Reloads the header by key, sets Anulado and saves. The detail rows stay in place.
            .LoadByPrimaryKey(Referencia)
            .Anulado = 1
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New TBLREMISIONES
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
    ''' <summary>
    ''' Same check as ValidarExistencia, but run against the database of the company that
    ''' CargarEmpresa loads for CodigoEmpresa.
    ''' </summary>
    Public Function ValidarExistenciaPorBD(ByVal Numero As String, ByVal CodigoEmpresa As String) As Boolean
        With New TBLREMISIONES
            Dim emp As New Empresas
            emp.CargarEmpresa(CodigoEmpresa)
            ' The connection string has to be set before LoadByPrimaryKey so that the lookup runs
            ' on that database. The database name is GM followed by the company Codigo, so a
            ' Codigo of 01 gives Database=GM01, on the server named by the Servidor app setting.
            ' If that setting is missing, ToString throws.
            .ConnectionString = "Data Source=" & ConfigurationManager.AppSettings("Servidor").ToString() & "; Database=GM" & emp.Codigo & "; User Id=" & emp.Loginbd & "; password=" & emp.Passwordbd & ";"
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
    Public Function ListarTodos() As DataTable
        With New TBLREMISIONES
            .Query.AddOrderBy(TBLREMISIONES.ColumnNames.Numero, WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Despite the parameter name, the argument is compared to Nit with Equal, so only exact Nit
    ''' matches come back, in ascending Nit order.
    ''' </summary>
    Public Function ListarPorNit(ByVal Numero As String) As DataTable
        With New TBLREMISIONES
            .Where.Nit.Value = Numero
            .Where.Nit.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy(TBLREMISIONES.ColumnNames.Nit, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        With New TBLREMISIONES
            ' Uses the same % wrapping as RecibosCaja.ListarPorNumero, so the text matches
            ' anywhere in Numero.
            .Where.Numero.Value = "%" & Numero & "%"
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLREMISIONES.ColumnNames.Numero, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Fills every field from the row for Numero in the default database, including TrasladoGM from
    ''' TRASLADO_PYG.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        With New TBLREMISIONES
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
            _TrasladoGM = .TRASLADO_PYG
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _Observaciones = .OBSERVACIONES
            _Documento = .DOCUMENTO
        End With
    End Sub
    ''' <summary>
    ''' Copies the same fields as CargarEncabezado, but from the company database chosen by
    ''' CodigoEmpresa. It builds the connection string in the same form as ValidarExistenciaPorBD.
    ''' </summary>
    Public Sub CargarEncabezadoPorBD(ByVal Numero As String, ByVal CodigoEmpresa As String)
        Dim objRemisiones As New TBLREMISIONES
        Dim emp As New Empresas
        emp.CargarEmpresa(CodigoEmpresa)
        With objRemisiones
            ' As in ValidarExistenciaPorBD, this assignment must come before LoadByPrimaryKey, or
            ' the row would be read from the default database.
            .ConnectionString = "Data Source=" & ConfigurationManager.AppSettings("Servidor").ToString() & "; Database=GM" & emp.Codigo & "; User Id=" & emp.Loginbd & "; password=" & emp.Passwordbd & ";"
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
            _TrasladoGM = .TRASLADO_PYG
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA
            _Observaciones = .OBSERVACIONES
            _Documento = .DOCUMENTO
        End With
    End Sub

End Class
