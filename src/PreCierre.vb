' Rolls the books forward to the next month on a background thread, then offers a separate routine
' that brings stock balances in line with counted quantities. Iniciar reads the current period
' from ControlMes and works out the next one. Inside one Transacciones transaction it copies the
' open receivable, payable, inventory and production-inventory balances of the current period into
' opening-balance rows of the next period. Progress and completion are reported through the
' ProcesoIniciado, ActualizarInfo and Finalizado events, which are raised on the worker thread.
' actualizarinventario loops over the adjustment rows and calls RecibirEntrada for each one;
' RecibirEntrada posts a special exit or a special entry for the gap between the stored balance
' and the counted quantity.
Imports CapaDatos
Public Class PreCierre
#Region "Declarar subproceso y eventos"

    ''' <summary>
    ''' Worker thread. Only IniciarSubproceso assigns it, so DetenerSubproceso needs
    ''' IniciarSubproceso to have run first. The error handler in Iniciar also aborts it.
    ''' </summary>
    Dim thr As System.Threading.Thread

    ''' <summary>
    ''' Carries four progress counters. In Iniciar only the first one moves: it goes up by one per
    ''' receivable row, and the other three stay at zero.
    ''' </summary>
    Public Delegate Sub ActualizarHandler(ByVal index1 As Integer, ByVal index2 As Integer, ByVal index3 As Integer, ByVal index4 As Integer)
    Public Delegate Sub FinalizadoHandler()
    ''' <summary>
    ''' Carries the four totals, sent once before any row is processed so subscribers can size a
    ''' progress display.
    ''' </summary>
    Public Delegate Sub ProcesoHandler(ByVal total1 As Integer, ByVal total2 As Integer, ByVal total3 As Integer, ByVal total4 As Integer)

    Public Event ActualizarInfo As ActualizarHandler
    Public Event ProcesoIniciado As ProcesoHandler
    Public Event Finalizado As FinalizadoHandler
#End Region
    ''' <summary>
    ''' Starts Iniciar on a new thread and returns at once, so callers learn the outcome only
    ''' through the events. Each call replaces the thread held in thr.
    ''' </summary>
    Public Sub IniciarSubproceso()

        thr = New System.Threading.Thread(AddressOf Iniciar)

        thr.Start()
    End Sub
    ''' <summary>
    ''' Aborts only when the state is exactly Running. Any other state, such as unstarted or already
    ''' stopped, leaves the thread alone.
    ''' </summary>
    Public Sub DetenerSubproceso()
        If thr.ThreadState = Threading.ThreadState.Running Then
            thr.Abort()
        End If
    End Sub
    ''' <summary>
    ''' Month-close body. It runs four stages in order (receivables, payables, inventory movements,
    ''' production movements) between trans.Iniciar and either trans.Confirmar or trans.Cancelar.
    ''' </summary>
    Private Sub Iniciar()
        Dim cXcobrar As New CuentasxCobrar
        Dim cXpagar As New CuentasxPagar
        Dim cXCDAO As New TBLCUENTASXCOBRAR
        Dim cXPDAO As New TBLCUENTASXPAGAR
        Dim movi As New Movimientos
        Dim costoM As New CostoMercancia
        Dim movim As New TBLMOVIMIENTOS
        Dim movim2 As New TBLMOVIMIENTOS
        Dim movimP As New TBLMOVIMIENTOSPRODUCCION
        Dim movimP2 As New TBLMOVIMIENTOSPRODUCCION

        Dim trans As New Transacciones

        ' Opens the transaction. Every stage below runs before Confirmar, and an exception in any
        ' stage reaches the Catch, which calls Cancelar.
        trans.Iniciar()

        Dim Mcontrol As New ControlMes
        Mcontrol.CargarControl()
        ' Mes is two-digit text. "03" becomes CInt 3, plus 1, formatted "00", which gives "04".
        ' For "12" this would give "13", which the December check below replaces.
        Dim Mesnew As String = Format(CInt(Mcontrol.Mes) + 1, "00").ToString
        Dim anionew As String = Mcontrol.Año

        ' December rollover: the year is Año + 1 formatted to four digits and the month is "01",
        ' so year Y month 12 becomes year Y+1 month 01.
        If CInt(Mcontrol.Mes) = 12 Then
            Dim añonew As String = Format(CInt(Mcontrol.Año) + 1, "0000").ToString
            Dim mesnew3 As String = "01"
            anionew = añonew
            Mesnew = mesnew3
        Else
        End If
        ' Key of the period being closed, year text followed by month text (for example "AAAA" and
        ' "07" give "AAAA07"). Rows are matched against it in every stage.
        Dim mesaux As String = Mcontrol.Año & Mcontrol.Mes
        Dim Mesnew2 As String
        Try
            ' Loads receivable rows from every period; the loop below keeps only those whose Mes
            ' equals mesaux.
            cXCDAO.LoadAll()
            Dim total1 As Integer
            ' Total sent to subscribers is the last index that ActualizarInfo will report. With 5
            ' rows it is 4 and the events send 0 through 4; with no rows it is 0.
            If cXCDAO.RowCount = 0 Then
                total1 = 0
            Else
                total1 = cXCDAO.RowCount - 1
            End If

            Dim total2 As Integer = 0
            Dim total3 As Integer = 0
            Dim total4 As Integer = 0

            RaiseEvent ProcesoIniciado(total1, total2, total3, total4)

            Dim nit As String
            Dim index1 As Integer = 0
            Dim index2 As Integer = 0
            Dim index3 As Integer = 0
            Dim index4 As Integer = 0

            ' Do…Loop While MoveNext handles the current row before advancing. The RowCount guard
            ' is needed because an empty set has no current row to read.
            If cXCDAO.RowCount > 0 Then
                Do
                    nit = cXCDAO.Numero

                    ' Only rows of the period being closed are carried forward; rows of other
                    ' periods are just counted for progress.
                    If cXCDAO.Mes = mesaux Then
                        ' The insert branch below writes SaldoInicial = 1, so a row with
                        ' Saldo_inicial = 1 is a carried balance rather than an original document.
                        ' Such a row is treated as settled when its credits equal its opening
                        ' balance: with Saldo_ini_mes 100 and Creditos 100 nothing is carried, and
                        ' with Creditos 40 the carried amount is 0 + 100 + 0 − 40 = 60.
                        If cXCDAO.Saldo_inicial = 1 Then

                            If cXCDAO.Saldo_ini_mes = cXCDAO.Creditos Then

                            Else
                                Mesnew2 = anionew.ToString & Mesnew.ToString
                                ' Re-running the close finds the next-month header already
                                ' present. In that case CargarEncabezado loads it, only
                                ' SaldoInicioMes is recomputed, and every other field keeps its
                                ' loaded value.
                                If cXcobrar.ValidarExistencia(cXCDAO.Numero, Mesnew2) Then
                                    cXcobrar.CargarEncabezado(cXCDAO.Numero, Mesnew2)
                                    cXcobrar.SaldoInicioMes = cXCDAO.Valor + cXCDAO.Saldo_ini_mes + cXCDAO.Debitos - cXCDAO.Creditos

                                    cXcobrar.ModificarEncabezado(cXCDAO.Numero, Mesnew2)

                                Else
                                    ' New next-month header. Valor, Creditos and Debitos are zero,
                                    ' so the whole carried amount sits in SaldoInicioMes, and
                                    ' SaldoInicial = 1 marks it as a carried row for the next
                                    ' close.
                                    cXcobrar.Numero = cXCDAO.Numero
                                    cXcobrar.Zona = cXCDAO.Zona
                                    cXcobrar.Mes = Mesnew2
                                    cXcobrar.Anulado = False
                                    cXcobrar.Nit = cXCDAO.Nit
                                    cXcobrar.Fecha = cXCDAO.Fecha
                                    cXcobrar.Vencimiento = cXCDAO.Vencimiento
                                    cXcobrar.Vendedor = cXCDAO.Vendedor
                                    cXcobrar.Valor = 0
                                    cXcobrar.SaldoInicioMes = cXCDAO.Valor + cXCDAO.Saldo_ini_mes + cXCDAO.Debitos - cXCDAO.Creditos
                                    cXcobrar.Creditos = 0
                                    cXcobrar.Debitos = 0
                                    cXcobrar.SaldoInicial = 1
                                    cXcobrar.TasaCambio = 0
                                    cXcobrar.FechaCreacion = cXCDAO.FECHACREACION
                                    ' Fixed account code written on every carried receivable
                                    ' header.
                                    cXcobrar.CuentaContable = "130505"
                                    cXcobrar.InsertarEncabezado()
                                End If
                            End If
                        Else
                            ' Original document row, settled when Valor equals Creditos. Otherwise
                            ' Valor 500, Creditos 200, Debitos 0, Saldo_ini_mes 0 carries 300.
                            If cXCDAO.Valor = cXCDAO.Creditos Then

                            Else
                                ' Same update-or-insert into the next month as the carried-row
                                ' branch above.
                                Mesnew2 = anionew.ToString & Mesnew.ToString
                                If cXcobrar.ValidarExistencia(cXCDAO.Numero, Mesnew2) Then
                                    cXcobrar.CargarEncabezado(cXCDAO.Numero, Mesnew2)
                                    cXcobrar.SaldoInicioMes = cXCDAO.Valor + cXCDAO.Saldo_ini_mes + cXCDAO.Debitos - cXCDAO.Creditos

                                    cXcobrar.ModificarEncabezado(cXCDAO.Numero, Mesnew2)

                                Else
                                    cXcobrar.Numero = cXCDAO.Numero
                                    cXcobrar.Zona = cXCDAO.Zona
                                    cXcobrar.Mes = Mesnew2
                                    cXcobrar.Anulado = False
                                    cXcobrar.Nit = cXCDAO.Nit
                                    cXcobrar.Fecha = cXCDAO.Fecha
                                    cXcobrar.Vencimiento = cXCDAO.Vencimiento
                                    cXcobrar.Vendedor = cXCDAO.Vendedor
                                    cXcobrar.Valor = 0
                                    cXcobrar.SaldoInicioMes = cXCDAO.Valor + cXCDAO.Saldo_ini_mes + cXCDAO.Debitos - cXCDAO.Creditos
                                    cXcobrar.Creditos = 0
                                    cXcobrar.Debitos = 0
                                    cXcobrar.SaldoInicial = 1
                                    cXcobrar.TasaCambio = 0
                                    cXcobrar.FechaCreacion = cXCDAO.FECHACREACION
                                    cXcobrar.CuentaContable = "130505"
                                    cXcobrar.InsertarEncabezado()
                                End If
                            End If
                        End If

                    End If

                    ' Raised once per receivable row, including rows of other periods and settled
                    ' rows. index1 is raised before it is incremented, so the first event reports
                    ' 0.
                    RaiseEvent ActualizarInfo(index1, index2, index3, index4)
                    index1 += 1
                Loop While cXCDAO.MoveNext
            End If
            ' Payables follow the receivable pattern with the sign reversed: carried amount =
            ' Valor + Saldo_ini_mes + Creditos − Debitos. For example Valor 800, Creditos 0,
            ' Debitos 300 carries 500. This loop raises no progress events.
            cXPDAO.LoadAll()
            If cXPDAO.RowCount > 0 Then
                Do

                    nit = cXPDAO.Numero

                    If cXPDAO.Mes = mesaux Then

                        If cXPDAO.Saldo_inicial = 1 Then

                            ' A carried payable row is skipped when Saldo_ini_mes equals Creditos.
                            If cXPDAO.Saldo_ini_mes = cXPDAO.Creditos Then

                            Else
                                Mesnew2 = anionew.ToString & Mesnew.ToString
                                ' Unlike receivables, the existence check, load and update use Nit
                                ' as part of the key together with Numero and the month.
                                If cXpagar.ValidarExistencia(cXPDAO.Numero, Mesnew2, cXPDAO.Nit) Then
                                    cXpagar.CargarEncabezado(cXPDAO.Numero, Mesnew2, cXPDAO.Nit)
                                    cXpagar.SaldoInicioMes = cXPDAO.Valor + cXPDAO.Saldo_ini_mes + cXPDAO.Creditos - cXPDAO.Debitos

                                    cXpagar.ModificarEncabezado(cXPDAO.Numero, Mesnew2, cXPDAO.Nit)
                                Else
                                    cXpagar.Numero = cXPDAO.Numero
                                    cXpagar.Zona = cXPDAO.Zona
                                    cXpagar.Mes = Mesnew2
                                    cXpagar.Anulado = 0
                                    cXpagar.Nit = cXPDAO.Nit
                                    cXpagar.Fecha = cXPDAO.Fecha
                                    cXpagar.Vencimiento = cXPDAO.Vencimiento
                                    cXpagar.Valor = 0
                                    cXpagar.SaldoInicioMes = cXPDAO.Valor + cXPDAO.Saldo_ini_mes + cXPDAO.Creditos - cXPDAO.Debitos
                                    cXpagar.Creditos = 0
                                    cXpagar.Debitos = 0
                                    cXpagar.SaldoInicial = 1
                                    cXpagar.TasaCambio = 0
                                    cXpagar.FechaCreacion = cXPDAO.FECHACREACION
                                    ' Fixed account code written on every carried payable header.
                                    ' Documento is also copied here, which the receivable insert
                                    ' does not do.
                                    cXpagar.CuentaContable = "220505"
                                    cXpagar.Documento = cXPDAO.Documento
                                    cXpagar.InsertarEncabezado()
                                End If
                            End If
                        Else
                            ' An original payable row is skipped when Valor equals Debitos.
                            If cXPDAO.Valor = cXPDAO.Debitos Then

                            Else
                                Mesnew2 = anionew.ToString & Mesnew.ToString
                                If cXpagar.ValidarExistencia(cXPDAO.Numero, Mesnew2, cXPDAO.Nit) Then
                                    cXpagar.CargarEncabezado(cXPDAO.Numero, Mesnew2, cXPDAO.Nit)
                                    cXpagar.SaldoInicioMes = cXPDAO.Valor + cXPDAO.Saldo_ini_mes + cXPDAO.Creditos - cXPDAO.Debitos

                                    cXpagar.ModificarEncabezado(cXPDAO.Numero, Mesnew2, cXPDAO.Nit)
                                Else
                                    cXpagar.Numero = cXPDAO.Numero
                                    cXpagar.Zona = cXPDAO.Zona
                                    cXpagar.Mes = Mesnew2
                                    cXpagar.Anulado = 0
                                    cXpagar.Nit = cXPDAO.Nit
                                    cXpagar.Fecha = cXPDAO.Fecha
                                    cXpagar.Vencimiento = cXPDAO.Vencimiento
                                    cXpagar.Valor = 0
                                    cXpagar.SaldoInicioMes = cXPDAO.Valor + cXPDAO.Saldo_ini_mes + cXPDAO.Creditos - cXPDAO.Debitos
                                    cXpagar.Creditos = 0
                                    cXpagar.Debitos = 0
                                    cXpagar.SaldoInicial = 1
                                    cXpagar.TasaCambio = 0
                                    cXpagar.FechaCreacion = cXPDAO.FECHACREACION
                                    cXpagar.CuentaContable = "220505"
                                    cXpagar.Documento = cXPDAO.Documento
                                    cXpagar.InsertarEncabezado()
                                End If

                            End If
                        End If

                    End If

                Loop While cXPDAO.MoveNext
            End If

            ' dOOdads query: a Where on MES equal to the closed period, with Load("AND") joining
            ' the where parameters, so movim holds only this month's rows.
            With movim
                .Where.MES.Value = mesaux
                .Where.MES.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.Load("AND")
                Dim totmov As Integer = .RowCount
            End With
            If movim.RowCount > 0 Then
                Do
                    Mesnew2 = anionew.ToString & Mesnew.ToString
                    ' Next-month row key is bodega, new month, cost centre and reference. If it
                    ' exists, only SALDOINICIAL is overwritten, so a re-run recomputes it from the
                    ' current month. Closing quantity = SALDOINICIAL + COMPRAS +
                    ' ENTRADASESPECIALES − (VENTAS + SALIDASESPECIALES); for example 10 + 5 + 2 −
                    ' (6 + 1) = 10.
                    If movim2.LoadByPrimaryKey(movim.BODEGA, Mesnew2, movim.CCOSTOS, movim.REFERENCIA) Then
                        movim2.SALDOINICIAL = movim.SALDOINICIAL + movim.COMPRAS + movim.ENTRADASESPECIALES - (movim.VENTAS + movim.SALIDASESPECIALES)
                        movim2.Save()
                    Else
                        ' New row: all movement and value counters start at zero, so next month
                        ' begins from the carried quantity alone. COSTOINICIAL is copied unchanged
                        ' from the current month, and FECHAULTIMACOMPRA gets the time of the
                        ' close.
                        movim2.AddNew()
                        movim2.BODEGA = movim.BODEGA
                        Mesnew2 = anionew.ToString & Mesnew.ToString
                        movim2.MES = Mesnew2
                        movim2.CCOSTOS = movim.CCOSTOS
                        movim2.REFERENCIA = movim.REFERENCIA
                        movim2.SALDOINICIAL = movim.SALDOINICIAL + movim.COMPRAS + movim.ENTRADASESPECIALES - (movim.VENTAS + movim.SALIDASESPECIALES)
                        movim2.COSTOINICIAL = movim.COSTOINICIAL
                        movim2.VENTAS = 0
                        movim2.COMPRAS = 0
                        movim2.ENTRADASESPECIALES = 0
                        movim2.SALIDASESPECIALES = 0
                        movim2.VALORCOMPRAS = 0
                        movim2.VALORVENTAS = 0
                        movim2.COMPRAS = 0
                        movim2.COSTOPONDERADOFINAL = 0
                        movim2.PROVEEDORULTIMACOMPRA = 0
                        movim2.FECHAULTIMACOMPRA = Date.Now
                        movim2.VALORULTIMACOMPRA = 0
                        movim2.RESERVASCLIENTE = 0
                        movim2.COSTOINICIALAJUSTADO = 0
                        movim2.COSTOPONDERADOFINALAJUSTADO = 0
                        movim2.COSTOINICIALAJUSTADOMES = 0
                        movim2.RESERVASINICIAL = 0
                        movim2.Save()
                    End If
                Loop While movim.MoveNext
            End If

            ' Production movements repeat the inventory stage with LOTE and ROLLO added to the
            ' key, so each lot and roll is carried as its own row.
            With movimP
                .Where.MES.Value = mesaux
                .Where.MES.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.Load("AND")
                Dim totmov2 As Integer = .RowCount
            End With
            If movimP.RowCount > 0 Then
                Do
                    Mesnew2 = anionew.ToString & Mesnew.ToString
                    If movimP2.LoadByPrimaryKey(movimP.BODEGA, Mesnew2, movimP.CCOSTOS, movimP.REFERENCIA, movimP.LOTE, movimP.ROLLO) Then
                        movimP2.SALDOINICIAL = movimP.SALDOINICIAL + movimP.COMPRAS + movimP.ENTRADASESPECIALES - (movimP.VENTAS + movimP.SALIDASESPECIALES)
                        movimP2.Save()
                    Else
                        movimP2.AddNew()
                        movimP2.BODEGA = movimP.BODEGA
                        movimP2.LOTE = movimP.LOTE
                        movimP2.ROLLO = movimP.ROLLO
                        Mesnew2 = anionew.ToString & Mesnew.ToString
                        movimP2.MES = Mesnew2
                        movimP2.CCOSTOS = movimP.CCOSTOS
                        movimP2.REFERENCIA = movimP.REFERENCIA
                        movimP2.SALDOINICIAL = movimP.SALDOINICIAL + movimP.COMPRAS + movimP.ENTRADASESPECIALES - (movimP.VENTAS + movimP.SALIDASESPECIALES)
                        movimP2.COSTOINICIAL = movimP.COSTOINICIAL
                        movimP2.VENTAS = 0
                        movimP2.COMPRAS = 0
                        movimP2.ENTRADASESPECIALES = 0
                        movimP2.SALIDASESPECIALES = 0
                        movimP2.VALORCOMPRAS = 0
                        movimP2.VALORVENTAS = 0
                        movimP2.COMPRAS = 0
                        movimP2.COSTOPONDERADOFINAL = 0
                        movimP2.PROVEEDORULTIMACOMPRA = 0
                        movimP2.FECHAULTIMACOMPRA = Date.Now
                        movimP2.VALORULTIMACOMPRA = 0
                        movimP2.RESERVASCLIENTE = 0
                        movimP2.COSTOINICIALAJUSTADO = 0
                        movimP2.COSTOPONDERADOFINALAJUSTADO = 0
                        movimP2.COSTOINICIALAJUSTADOMES = 0
                        movimP2.RESERVASINICIAL = 0
                        movimP2.Save()
                    End If
                Loop While movimP.MoveNext
            End If
            ' Moves the loaded ControlMes object to the new period in memory.
            Mcontrol.Mes = Mesnew
            Mcontrol.Año = anionew
            ' Commits all four stages together. Nothing is committed earlier, so a failure in the
            ' payables or inventory stage also undoes the receivable rows.
            trans.Confirmar()
            ActualizarCostos(Mesnew)
            ' Raised only after a successful commit; the Catch path does not raise it.
            RaiseEvent Finalizado()
        Catch ex As Exception
            ' The message box is shown from the worker thread. Cancelar then rolls back every
            ' stage, and Abort ends this same thread, so Finalizado is never raised after an
            ' error.
            MsgBox(ex.ToString)
            trans.Cancelar()
            thr.Abort()
        End Try
    End Sub

    Public Sub ActualizarCostos(ByVal Mes As String)
    End Sub


    ''' <summary>
    ''' Returns 0 when all adjustment rows were processed and committed, and 1 when an exception
    ''' reached the Catch, after rolling back. Conexion is set to the pre-close connection setting
    ''' before the transaction starts and the rows load.
    ''' </summary>
    Function actualizarinventario() As Integer
        Dim Ajuste As New TBLAJUSTE
        Dim trans As New Transacciones

        Conexion = My.Settings.ConexionPreCierre

        trans.Iniciar()
        Ajuste.LoadAll()
        Try
            If Ajuste.RowCount > 0 Then
                Do
                    ' RecibirEntrada catches its own posting errors and returns 0, so those
                    ' failures do not reach this Catch.
                    RecibirEntrada(Ajuste.BODEGA, Ajuste.REFERENCIA, Ajuste.CANTIDAD, Ajuste.MES)
                Loop While Ajuste.MoveNext
            End If

            trans.Confirmar()
            actualizarinventario = 0
        Catch ex As Exception
            trans.Cancelar()
            actualizarinventario = 1
        End Try

    End Function

    ''' <summary>
    ''' Treats Cantidad as the target quantity for one reference in one warehouse and month. Returns
    ''' 1 when an adjustment document was posted. Returns 0 when the product does not exist or
    ''' posting failed. When the balance already equals Cantidad, nothing is posted and the Integer
    ''' default 0 is returned.
    ''' </summary>
    Function RecibirEntrada(ByVal Bodega As String, ByVal Referencia As String, ByVal Cantidad As Double, ByVal Mes As String) As Integer
        ' Prefixes the warehouse code, so "5" becomes "005". All lookups and documents below use
        ' the prefixed value.
        Bodega = "00" + Bodega
        Dim Diferencia As Decimal
        Dim Movim As New Movimientos
        Conexion = My.Settings.ConexionPreCierre
        Dim prod As New Productos

        If prod.ValidarExistencia(Referencia) Then
            prod.CargarProducto(Referencia)
            ' The movement key uses the product's own cost centre, loaded by CargarProducto just
            ' above.
            If Movim.ValidarExistencia(Bodega, Mes, prod.Ccostos, Referencia) Then
                ' Current balance, for example 20 + 5 + 3 − (2 + 4) = 22.
                Dim saldo As Decimal = Movim.SaldoInicial + Movim.EntradasEspeciales + Movim.Compras - (Movim.SalidasEspeciales + Movim.Ventas)
                ' Balance above the count: post a special exit for the excess. With saldo 22 and
                ' Cantidad 18, Diferencia is 4.
                If saldo > Cantidad Then
                    Diferencia = saldo - Cantidad

                    'salida por ajuste de inventario

                    Dim trans4 As New Transacciones
                    Conexion = My.Settings.ConexionPreCierre
                    ' Each adjustment branch opens its own transaction, so one reference's
                    ' document and movement update are committed or undone together.
                    trans4.Iniciar()

                    Try
                        'realizar salida especial para igualar
                        Dim sale As New SalidasEspeciales
                        Dim det As New DetallesSalidasEspeciales
                        Dim Movim3 As New Movimientos
                        ' Exit header with zero value and placeholder fields. Only Mes, Bodega and
                        ' the dates carry real data.
                        With sale
                            .Mes = Mes
                            .Anulado = False
                            .Fecha = Date.Now
                            .PlanProd = 0
                            .CodigoProd = 0
                            .CuentaDebito = ""
                            .CuentaCredito = ""
                            .PuestoTrabajo = "-"
                            .Cliente = "-"
                            .Vendedor = "-"
                            .CodigoProd = "-"
                            .Valor = 0
                            .Bodega = Bodega
                            .Espera = False
                            .Anulado = False
                            .FechaCreacion = Date.Now
                            .ClaveUsuario = "Belmezo"
                            .Observaciones = "Ajuste Salida generado por Belmezo"
                            .NumeroDocumentoEspera = ""
                            .Zona = "-"
                            .InsertarEncabezado()
                        End With

                        ' The detail number comes from UltimaInsertada2 right after
                        ' InsertarEncabezado, so the header must be inserted before this line.
                        det.Numero = sale.UltimaInsertada2(Conexion)
                        det.Referencia = Referencia
                        prod.CargarProducto(Referencia)
                        det.Descripcion = prod.Nombre
                        det.Cantidad = Diferencia
                        det.Valor = 0
                        det.Descuento = 0
                        det.TarifaIva = 0
                        det.Ensamblado = 0
                        det.Anulado = 0
                        det.Observacion = ""
                        det.Factura = ""
                        det.Ccostos = prod.Ccostos
                        det.Serie = ""
                        det.InsertarDetalle()

                        ' Adds the difference to the month's special exits, updating the row if it
                        ' exists or inserting one otherwise. In the example the balance becomes 22
                        ' − 4 = 18, matching the count.
                        If Movim3.ValidarExistencia(Bodega, Mes, prod.Ccostos, Referencia) Then
                            Movim3.SalidasEspeciales = Movim3.SalidasEspeciales + Diferencia
                            Movim3.Modificar(Bodega, Mes, prod.Ccostos, Referencia)
                        Else
                            Movim3.Bodega = Bodega
                            Movim3.Mes = Mes
                            Movim3.Ccostos = prod.Ccostos
                            Movim3.Referencia = Referencia
                            Movim3.SalidasEspeciales = Diferencia
                            Movim3.FechaUltimaCompra = Date.Now
                            Movim3.Insertar()
                        End If

                        trans4.Confirmar()
                        RecibirEntrada = 1
                    Catch ex As Exception
                        trans4.Cancelar()
                        RecibirEntrada = 0
                    End Try

                    'fin salida por ajuste inventario

                ElseIf saldo < Cantidad Then
                    ' Balance below the count: post a special entry for the shortfall. With saldo
                    ' 10 and Cantidad 14, Diferencia is 4.
                    Diferencia = Cantidad - saldo
                    ''''''Entrada especial
                    Dim trans5 As New Transacciones
                    Conexion = My.Settings.ConexionPreCierre
                    trans5.Iniciar()

                    Try
                        'realizar entrada especial para igualar
                        Dim sale As New EntradasEspeciales
                        Dim det As New DetallesEntradasEspeciales
                        Dim Movim3 As New Movimientos
                        ' Entry header mirrors the exit header, with empty text instead of "-" in
                        ' the placeholder fields.
                        With sale
                            .Mes = Mes
                            .Anulado = False
                            .Fecha = Date.Now
                            .PlanProd = 0
                            .CodigoProd = ""
                            .CuentaDebito = ""
                            .CuentaCredito = ""
                            .Valor = 0
                            .Bodega = Bodega
                            .Espera = False
                            .Anulado = False
                            .FechaCreacion = Date.Now
                            .ClaveUsuario = "Belmezo"
                            .Observaciones = "Ajuste Entrada generado por Belmezo"
                            .NumeroDocumentoEspera = ""
                            .Zona = ""
                            .InsertarEncabezado()
                        End With

                        det.Numero = sale.UltimaInsertada2(Conexion)
                        det.Referencia = Referencia
                        prod.CargarProducto(Referencia)
                        det.Descripcion = prod.Nombre
                        det.Cantidad = Diferencia
                        det.Valor = 0
                        det.Descuento = 0
                        det.TarifaIva = 0
                        det.Ensamblado = 0
                        det.Anulado = 0
                        det.Observacion = ""
                        det.Factura = ""
                        det.Ccostos = prod.Ccostos
                        det.Serie = ""
                        det.InsertarDetalle()

                        ' Adds the difference to the month's special entries, so in the example
                        ' the balance becomes 10 + 4 = 14.
                        If Movim3.ValidarExistencia(Bodega, Mes, prod.Ccostos, Referencia) Then
                            Movim3.EntradasEspeciales = Movim3.EntradasEspeciales + Diferencia
                            Movim3.Modificar(Bodega, Mes, prod.Ccostos, Referencia)
                        Else
                            Movim3.Bodega = Bodega
                            Movim3.Mes = Mes
                            Movim3.Ccostos = prod.Ccostos
                            Movim3.Referencia = Referencia
                            Movim3.EntradasEspeciales = Diferencia
                            Movim3.FechaUltimaCompra = Date.Now
                            Movim3.Insertar()
                        End If

                        trans5.Confirmar()
                        RecibirEntrada = 1
                    Catch ex As Exception
                        trans5.Cancelar()
                        RecibirEntrada = 0
                    End Try
                Else

                End If
            Else

                ''''''Entrada especial
                Diferencia = Cantidad
                ' No movement row for this month: the whole counted quantity is posted as an
                ' entry. A count of 7 gives an entry of 7 and a movement row whose
                ' EntradasEspeciales is 7.
                Dim trans5 As New Transacciones
                Conexion = My.Settings.ConexionPreCierre
                trans5.Iniciar()

                Try
                    'realizar entrada especial para igualar
                    Dim sale As New EntradasEspeciales
                    Dim det As New DetallesEntradasEspeciales
                    Dim Movim3 As New Movimientos

                    'ingresar encabezado de E.especiales
                    With sale
                        .Mes = Mes
                        .Anulado = False
                        .Fecha = Date.Now
                        .PlanProd = 0
                        .CodigoProd = ""
                        .CuentaDebito = ""
                        .CuentaCredito = ""
                        .Valor = 0
                        .Bodega = Bodega
                        .Espera = False
                        .Anulado = False
                        .FechaCreacion = Date.Now
                        .ClaveUsuario = "Belmezo"
                        .Observaciones = "Ajuste Entrada generado por Belmezo"
                        .NumeroDocumentoEspera = ""
                        .Zona = ""
                        .InsertarEncabezado()
                    End With
                    'ingresar detalle
                    det.Numero = sale.UltimaInsertada2(Conexion)
                    det.Referencia = Referencia
                    prod.CargarProducto(Referencia)
                    det.Descripcion = prod.Nombre
                    det.Cantidad = Diferencia
                    det.Valor = 0
                    det.Descuento = 0
                    det.TarifaIva = 0
                    det.Ensamblado = 0
                    det.Anulado = 0
                    det.Observacion = ""
                    det.Factura = ""
                    det.Ccostos = prod.Ccostos
                    det.Serie = ""
                    det.InsertarDetalle()

                    'ingresar o modificar movimiento de acuerdo al documento

                    If Movim3.ValidarExistencia(Bodega, Mes, prod.Ccostos, Referencia) Then
                        Movim3.EntradasEspeciales = Movim3.EntradasEspeciales + Diferencia
                        Movim3.Modificar(Bodega, Mes, prod.Ccostos, Referencia)
                    Else
                        Movim3.Bodega = Bodega
                        Movim3.Mes = Mes
                        Movim3.Ccostos = prod.Ccostos
                        Movim3.Referencia = Referencia
                        Movim3.EntradasEspeciales = Diferencia
                        Movim3.FechaUltimaCompra = Date.Now
                        Movim3.Insertar()
                    End If


                    trans5.Confirmar()
                    RecibirEntrada = 1
                Catch ex As Exception
                    trans5.Cancelar()
                    RecibirEntrada = 0
                End Try
            End If
        Else
            ' Unknown reference: nothing is posted and 0 is returned.
            RecibirEntrada = 0
        End If
    End Function

End Class
