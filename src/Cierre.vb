' Performs a month-end closing on a background thread and reconciles stored inventory balances
' against counted quantities. Iniciar reads the current period from ControlMes. It carries each
' unsettled receivable and payable of that period into the next period as an opening balance, and
' rolls each warehouse and production inventory row forward with its closing quantity. Only after
' that does it advance ControlMes and call Trans.Confirmar. Callers start it with
' IniciarSubproceso and follow it through ProcesoIniciado, ActualizarInfo and Finalizado, which
' are raised on the worker thread. Separately, actualizarinventario walks TBLAJUSTE and uses
' RecibirEntrada to post a special exit or entry for each difference between a stored balance and
' a counted quantity.
Imports System.Data.SqlClient
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class Cierre

    ''' <summary>
    ''' Set only by IniciarSubproceso, so it is Nothing until that has run; DetenerSubproceso reads
    ''' its state and the Catch in Iniciar aborts it.
    ''' </summary>
    Private thr As Threading.Thread

    ''' <summary>
    ''' Raised once per receivable row, with index1 counting rows from 0; the other three indexes
    ''' stay 0. Handlers run on the worker thread, so a form that handles this event must marshal to
    ''' its own thread before touching controls.
    ''' </summary>
    Public Event ActualizarInfo As ActualizarHandler
    ''' <summary>
    ''' Raised once, before the receivables loop. Its total1 equals the last index1 that
    ''' ActualizarInfo will report; the other three totals are passed as 0.
    ''' </summary>
    Public Event ProcesoIniciado As ProcesoHandler
    ''' <summary>
    ''' Raised only after the commit and the ActualizarCostos call; a failure inside Iniciar ends
    ''' without raising it.
    ''' </summary>
    Public Event Finalizado As FinalizadoHandler

    ''' <summary>
    ''' The four indexes line up position for position with the four totals passed through
    ''' ProcesoHandler.
    ''' </summary>
    Public Delegate Sub ActualizarHandler(ByVal index1 As Integer, ByVal index2 As Integer, ByVal index3 As Integer, ByVal index4 As Integer)
    Public Delegate Sub FinalizadoHandler()
    Public Delegate Sub ProcesoHandler(ByVal total1 As Integer, ByVal total2 As Integer, ByVal total3 As Integer, ByVal total4 As Integer)

    ''' <summary>
    ''' Each call creates a new thread and overwrites thr, so DetenerSubproceso can only reach the
    ''' latest worker. Iniciar returns nothing to this caller; results arrive only through the
    ''' events.
    ''' </summary>
    Public Sub IniciarSubproceso()
        thr = New Threading.Thread(AddressOf Iniciar)
        thr.Start()
    End Sub

    ''' <summary>
    ''' Requires IniciarSubproceso to have run first. Abort is requested only when the state equals
    ''' exactly Running; a thread that has finished, has not started, or is blocked in a wait
    ''' reports a different ThreadState value and is left alone.
    ''' </summary>
    Public Sub DetenerSubproceso()
        If thr.ThreadState = Threading.ThreadState.Running Then
            thr.Abort()
        End If
    End Sub

    ''' <summary>
    ''' Runs four passes in order: receivables, payables, warehouse inventory and production
    ''' inventory. Each pass touches only rows whose Mes equals the current period and writes into
    ''' the next period. An exception in any pass leads to Trans.Cancelar and ends the thread.
    ''' </summary>
    Private Sub Iniciar()

        Dim total1 As Integer
        Dim total2 As Integer
        Dim total3 As Integer
        Dim total4 As Integer
        Dim Numero As String
        Dim MesNuevo, AñoNuevo As String

        Dim EncabezadoCuentasXCobrar As New CuentasxCobrar
        Dim EncabezadoCuentasXPagar As New CuentasxPagar
        Dim CuentasCobrar As New TBLCUENTASXCOBRAR
        Dim CuentasPagar As New TBLCUENTASXPAGAR
        Dim Movimientos As New Movimientos
        Dim CostoMercancia As New CostoMercancia
        Dim Movs As New TBLMOVIMIENTOS
        Dim Mov As New TBLMOVIMIENTOS
        Dim MovsPro As New TBLMOVIMIENTOSPRODUCCION
        Dim MovPro As New TBLMOVIMIENTOSPRODUCCION
        Dim Trans As New Transacciones


        ' Trans.Iniciar, CargarControl and the period arithmetic all run before the Try, so the
        ' Catch below does not handle exceptions from them.
        Trans.Iniciar()

        Dim Control As New ControlMes
        Control.CargarControl()
        ' Mes is stored as text; it is parsed, incremented and padded to two digits, so 07 becomes
        ' 08 and 09 becomes 10. December needs the branch below, because 12 plus one would give
        ' 13.
        MesNuevo = Format(CInt(Control.Mes) + 1, "00").ToString
        AñoNuevo = Control.Año

        Dim MesActual, PeriodoNuevo As String

        ' December rolls over: the year is incremented and padded to four digits, and the new
        ' month becomes 01.
        If CInt(Control.Mes) = 12 Then
            Dim anno As String = Format((CInt(Control.Año) + 1), "0000").ToString
            Dim mess As String = "01"
            AñoNuevo = anno
            MesNuevo = mess
        Else
        End If


        ' Period keys are the year text followed by the month text as ControlMes stores them. Rows
        ' are matched against this string by plain equality, so every table's Mes must use the
        ' same format.
        MesActual = Control.Año & Control.Mes

        Try

            ' All receivables are loaded, not just the current period. Rows of other periods are
            ' skipped inside the loop but still advance index1, so progress covers the whole
            ' table.
            CuentasCobrar.LoadAll()

            ' RowCount minus one makes total1 the last index reported: with 3 rows the loop
            ' reports 0, 1 and 2, and total1 is 2.
            If CuentasCobrar.RowCount = 0 Then
                total1 = 0
            Else
                total1 = CuentasCobrar.RowCount - 1
            End If

            total2 = 0
            total3 = 0
            total4 = 0
            RaiseEvent ProcesoIniciado(total1, total2, total3, total4)

            'Recorre la tabla de cuentas por cobrar --------------------------------------
            Dim index1, index2, index3, index4 As Integer
            index1 = 0
            index2 = 0
            index3 = 0
            index4 = 0

            ' A Do ... Loop While body runs once before MoveNext is checked, so on an empty table
            ' it would read a row that isn't there; this check skips the loop entirely when there
            ' are no rows.
            If CuentasCobrar.RowCount = 0 Then

            Else
                Do
                    Numero = CuentasCobrar.Numero

                    ' Rows of any other period fall through untouched.
                    If CuentasCobrar.Mes = MesActual Then
                        ' A row with Saldo_inicial = 1 was carried in by an earlier closing, so
                        ' its open amount sits in Saldo_ini_mes and its Valor is 0. It is settled
                        ' when credits equal that carried amount plus debits, and a settled row is
                        ' not carried again.
                        If CuentasCobrar.Saldo_inicial = 1 Then
                            ' Example: carried amount 900, debits 0, credits 900 gives 900 + 0 =
                            ' 900, so nothing is written. Credits of 400 instead leave 500 to
                            ' carry forward.
                            If CuentasCobrar.Saldo_ini_mes + CuentasCobrar.Debitos = CuentasCobrar.Creditos Then

                            Else
                                PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                                ' The target row is keyed by Numero and the new period. If an
                                ' earlier run of this closing already created it, the Else branch
                                ' updates it instead of inserting a second copy.
                                If Not EncabezadoCuentasXCobrar.ValidarExistencia(CuentasCobrar.Numero, PeriodoNuevo) Then
                                    EncabezadoCuentasXCobrar.Numero = CuentasCobrar.Numero
                                    EncabezadoCuentasXCobrar.Zona = CuentasCobrar.Zona
                                    EncabezadoCuentasXCobrar.Mes = PeriodoNuevo
                                    EncabezadoCuentasXCobrar.Anulado = False
                                    EncabezadoCuentasXCobrar.Nit = CuentasCobrar.Nit
                                    EncabezadoCuentasXCobrar.Fecha = CuentasCobrar.Fecha
                                    EncabezadoCuentasXCobrar.Vencimiento = CuentasCobrar.Vencimiento
                                    EncabezadoCuentasXCobrar.Vendedor = CuentasCobrar.Vendedor
                                    ' The new row starts with Valor 0, zero debits and credits,
                                    ' and SaldoInicial 1, which sends it down the carried-row test
                                    ' at the next closing.
                                    EncabezadoCuentasXCobrar.Valor = 0
                                    ' Valor and Saldo_ini_mes are both added, so one expression
                                    ' covers both kinds of row. Example: Valor 1000, Saldo_ini_mes
                                    ' 0, debits 200, credits 300 gives 1000 + 0 + 200 - 300 = 900
                                    ' carried forward.
                                    EncabezadoCuentasXCobrar.SaldoInicioMes = (CuentasCobrar.Valor + CuentasCobrar.Saldo_ini_mes + CuentasCobrar.Debitos) - CuentasCobrar.Creditos
                                    EncabezadoCuentasXCobrar.Creditos = 0
                                    EncabezadoCuentasXCobrar.Debitos = 0
                                    EncabezadoCuentasXCobrar.SaldoInicial = 1
                                    EncabezadoCuentasXCobrar.TasaCambio = 0
                                    ' Fecha, Vencimiento and FechaCreacion are copied unchanged,
                                    ' so the carried row keeps the source document's dates rather
                                    ' than the closing date.
                                    EncabezadoCuentasXCobrar.FechaCreacion = CuentasCobrar.FECHACREACION
                                    ' CuentaContable is set to a fixed code here rather than
                                    ' copied from the source row.
                                    EncabezadoCuentasXCobrar.CuentaContable = "130505"
                                    EncabezadoCuentasXCobrar.InsertarEncabezado()
                                Else
                                    ' The existing row is loaded first, and only SaldoInicioMes is
                                    ' changed on the object before ModificarEncabezado. Rerunning
                                    ' the closing therefore recomputes the carried amount instead
                                    ' of adding another row.
                                    EncabezadoCuentasXCobrar.CargarEncabezado(CuentasCobrar.Numero, PeriodoNuevo)
                                    EncabezadoCuentasXCobrar.SaldoInicioMes = (CuentasCobrar.Valor + CuentasCobrar.Saldo_ini_mes + CuentasCobrar.Debitos) - CuentasCobrar.Creditos
                                    EncabezadoCuentasXCobrar.ModificarEncabezado(CuentasCobrar.Numero, PeriodoNuevo)
                                End If
                            End If
                        Else
                            ' A row raised in this month keeps its amount in Valor, so it is
                            ' settled when credits equal Valor plus debits. Only unsettled rows
                            ' reach the next period.
                            If CuentasCobrar.Valor + CuentasCobrar.Debitos = CuentasCobrar.Creditos Then

                            Else
                                ' From here on this branch is identical to the carried-row branch
                                ' above, so a change to how receivables are carried must be made
                                ' in both. Example: Valor 1000, debits 0, credits 1000 is settled
                                ' and skipped; credits of 600 carry 400.
                                PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                                If Not EncabezadoCuentasXCobrar.ValidarExistencia(CuentasCobrar.Numero, PeriodoNuevo) Then
                                    EncabezadoCuentasXCobrar.Numero = CuentasCobrar.Numero
                                    EncabezadoCuentasXCobrar.Zona = CuentasCobrar.Zona
                                    EncabezadoCuentasXCobrar.Mes = PeriodoNuevo
                                    EncabezadoCuentasXCobrar.Anulado = False
                                    EncabezadoCuentasXCobrar.Nit = CuentasCobrar.Nit
                                    EncabezadoCuentasXCobrar.Fecha = CuentasCobrar.Fecha
                                    EncabezadoCuentasXCobrar.Vencimiento = CuentasCobrar.Vencimiento
                                    EncabezadoCuentasXCobrar.Vendedor = CuentasCobrar.Vendedor
                                    EncabezadoCuentasXCobrar.Valor = 0
                                    EncabezadoCuentasXCobrar.SaldoInicioMes = (CuentasCobrar.Valor + CuentasCobrar.Saldo_ini_mes + CuentasCobrar.Debitos) - CuentasCobrar.Creditos
                                    EncabezadoCuentasXCobrar.Creditos = 0
                                    EncabezadoCuentasXCobrar.Debitos = 0
                                    EncabezadoCuentasXCobrar.SaldoInicial = 1
                                    EncabezadoCuentasXCobrar.TasaCambio = 0
                                    EncabezadoCuentasXCobrar.FechaCreacion = CuentasCobrar.FECHACREACION
                                    EncabezadoCuentasXCobrar.CuentaContable = "130505"
                                    EncabezadoCuentasXCobrar.InsertarEncabezado()
                                Else
                                    EncabezadoCuentasXCobrar.CargarEncabezado(CuentasCobrar.Numero, PeriodoNuevo)
                                    EncabezadoCuentasXCobrar.SaldoInicioMes = (CuentasCobrar.Valor + CuentasCobrar.Saldo_ini_mes + CuentasCobrar.Debitos) - CuentasCobrar.Creditos
                                    EncabezadoCuentasXCobrar.ModificarEncabezado(CuentasCobrar.Numero, PeriodoNuevo)
                                End If
                            End If
                        End If
                    End If


                    ' Raised for every row, whether it matched the period or not, and before
                    ' index1 advances, so the first report is index 0.
                    RaiseEvent ActualizarInfo(index1, index2, index3, index4)
                    index1 = index1 + 1
                Loop While CuentasCobrar.MoveNext

            End If

            'Recorre la tabla de Cuentas por Pagar --------------------------------------

            CuentasPagar.LoadAll()
            ' Same guard as for receivables, for the same Do ... Loop While reason. This pass
            ' raises no progress event.
            If CuentasPagar.RowCount > 0 Then
                Do
                    Numero = CuentasPagar.Numero

                    If CuentasPagar.Mes = MesActual Then
                        ' Payables use the receivables logic with Debitos and Creditos swapped:
                        ' Creditos add to the open amount and Debitos reduce it.
                        If CuentasPagar.Saldo_inicial = 1 Then
                            ' Example: carried 500, credits 100, debits 600 gives 500 + 100 = 600,
                            ' so the row is settled. Debits of 200 instead leave 400 to carry
                            ' forward.
                            If CuentasPagar.Saldo_ini_mes + CuentasPagar.Creditos = CuentasPagar.Debitos Then

                            Else
                                PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                                ' Payable rows are keyed by Numero, period and Nit, so two third
                                ' parties may share a document number. Every lookup, load and
                                ' update in this pass passes all three.
                                If Not EncabezadoCuentasXPagar.ValidarExistencia(CuentasPagar.Numero, PeriodoNuevo, CuentasPagar.Nit) Then
                                    EncabezadoCuentasXPagar.Numero = CuentasPagar.Numero
                                    EncabezadoCuentasXPagar.Zona = CuentasPagar.Zona
                                    EncabezadoCuentasXPagar.Mes = PeriodoNuevo
                                    EncabezadoCuentasXPagar.Anulado = 0
                                    EncabezadoCuentasXPagar.Nit = CuentasPagar.Nit
                                    EncabezadoCuentasXPagar.Fecha = CuentasPagar.Fecha
                                    EncabezadoCuentasXPagar.Vencimiento = CuentasPagar.Vencimiento
                                    EncabezadoCuentasXPagar.Valor = 0
                                    ' Example: Valor 500, Saldo_ini_mes 0, credits 0, debits 200
                                    ' gives 500 + 0 + 0 - 200 = 300 as the opening balance of the
                                    ' new period.
                                    EncabezadoCuentasXPagar.SaldoInicioMes = (CuentasPagar.Valor + CuentasPagar.Saldo_ini_mes + CuentasPagar.Creditos) - CuentasPagar.Debitos
                                    EncabezadoCuentasXPagar.Creditos = 0
                                    EncabezadoCuentasXPagar.Debitos = 0
                                    EncabezadoCuentasXPagar.SaldoInicial = 1
                                    EncabezadoCuentasXPagar.TasaCambio = 0
                                    EncabezadoCuentasXPagar.FechaCreacion = CuentasPagar.FECHACREACION
                                    EncabezadoCuentasXPagar.CuentaContable = "220505"
                                    ' Unlike the receivables pass, Documento is carried over too.
                                    EncabezadoCuentasXPagar.Documento = CuentasPagar.Documento
                                    EncabezadoCuentasXPagar.InsertarEncabezado()
                                Else
                                    ' As with receivables, an existing target row only has
                                    ' SaldoInicioMes replaced before it is written back.
                                    EncabezadoCuentasXPagar.CargarEncabezado(CuentasPagar.Numero, PeriodoNuevo, CuentasPagar.Nit)
                                    EncabezadoCuentasXPagar.SaldoInicioMes = (CuentasPagar.Valor + CuentasPagar.Saldo_ini_mes + CuentasPagar.Creditos) - CuentasPagar.Debitos
                                    EncabezadoCuentasXPagar.ModificarEncabezado(CuentasPagar.Numero, PeriodoNuevo, CuentasPagar.Nit)
                                End If
                            End If
                        Else
                            ' An original payable is settled when debits, not credits, reach
                            ' Valor plus credits.
                            If CuentasPagar.Valor + CuentasPagar.Creditos = CuentasPagar.Debitos Then

                            Else
                                ' Same body as the carried-row branch above; keep the two in step
                                ' when editing.
                                PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                                If Not EncabezadoCuentasXPagar.ValidarExistencia(CuentasPagar.Numero, PeriodoNuevo, CuentasPagar.Nit) Then
                                    EncabezadoCuentasXPagar.Numero = CuentasPagar.Numero
                                    EncabezadoCuentasXPagar.Zona = CuentasPagar.Zona
                                    EncabezadoCuentasXPagar.Mes = PeriodoNuevo
                                    EncabezadoCuentasXPagar.Anulado = 0
                                    EncabezadoCuentasXPagar.Nit = CuentasPagar.Nit
                                    EncabezadoCuentasXPagar.Fecha = CuentasPagar.Fecha
                                    EncabezadoCuentasXPagar.Vencimiento = CuentasPagar.Vencimiento
                                    EncabezadoCuentasXPagar.Valor = 0
                                    EncabezadoCuentasXPagar.SaldoInicioMes = (CuentasPagar.Valor + CuentasPagar.Saldo_ini_mes + CuentasPagar.Creditos) - CuentasPagar.Debitos
                                    EncabezadoCuentasXPagar.Creditos = 0
                                    EncabezadoCuentasXPagar.Debitos = 0
                                    EncabezadoCuentasXPagar.SaldoInicial = 1
                                    EncabezadoCuentasXPagar.TasaCambio = 0
                                    EncabezadoCuentasXPagar.FechaCreacion = CuentasPagar.FECHACREACION
                                    EncabezadoCuentasXPagar.CuentaContable = "220505"
                                    EncabezadoCuentasXPagar.Documento = CuentasPagar.Documento
                                    EncabezadoCuentasXPagar.InsertarEncabezado()
                                Else
                                    EncabezadoCuentasXPagar.CargarEncabezado(CuentasPagar.Numero, PeriodoNuevo, CuentasPagar.Nit)
                                    EncabezadoCuentasXPagar.SaldoInicioMes = (CuentasPagar.Valor + CuentasPagar.Saldo_ini_mes + CuentasPagar.Creditos) - CuentasPagar.Debitos
                                    EncabezadoCuentasXPagar.ModificarEncabezado(CuentasPagar.Numero, PeriodoNuevo, CuentasPagar.Nit)
                                End If
                            End If
                        End If
                    End If

                Loop While CuentasPagar.MoveNext
            End If

            'Recorre la tabla de movimiento de inventarios producto --------------------------------------

            Movs.Where.MES.Value = MesActual
            ' Only inventory rows of the current period are loaded, through the dOOdads
            ' where-parameter API. Query.Load joins the parameters with AND, and there is only one
            ' here.
            Movs.Where.MES.Operator = WhereParameter.Operand.Equal
            Movs.Query.Load("AND")

            total2 = Movs.RowCount

            ' Same guard against the Do ... Loop While reading from an empty set.
            If Movs.RowCount > 0 Then
                Do
                    'recorre los movimientos de cada bodega
                    PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                    ' The next-period row is looked up by warehouse, new period, cost center and
                    ' reference. One Mov object serves every row: each iteration either loads it
                    ' by key or adds a new row to it.
                    If Not Mov.LoadByPrimaryKey(Movs.BODEGA, PeriodoNuevo, Movs.CCOSTOS, Movs.REFERENCIA) Then
                        Mov.AddNew()
                        Mov.BODEGA = Movs.BODEGA
                        PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                        Mov.MES = PeriodoNuevo
                        Mov.CCOSTOS = Movs.CCOSTOS
                        Mov.REFERENCIA = Movs.REFERENCIA
                        ' The closing quantity of the current period becomes the opening quantity
                        ' of the next: opening plus purchases plus special entries, minus sales
                        ' and special exits. Example: 10 + 5 + 2 - (4 + 1) = 12.
                        Mov.SALDOINICIAL = (Movs.SALDOINICIAL + Movs.COMPRAS + Movs.ENTRADASESPECIALES) - (Movs.VENTAS + Movs.SALIDASESPECIALES)
                        ' The opening cost is copied from the current period as it stands, not
                        ' recalculated.
                        Mov.COSTOINICIAL = Movs.COSTOINICIAL
                        ' All movement counters and values of the new row start at 0, so the new
                        ' period's activity accumulates from nothing.
                        Mov.VENTAS = 0
                        Mov.COMPRAS = 0
                        Mov.ENTRADASESPECIALES = 0
                        Mov.SALIDASESPECIALES = 0
                        Mov.VALORCOMPRAS = 0
                        Mov.VALORVENTAS = 0
                        Mov.COMPRAS = 0
                        Mov.COSTOPONDERADOFINAL = 0
                        Mov.PROVEEDORULTIMACOMPRA = 0
                        ' The last-purchase date is set to the moment of the closing, while the
                        ' last-purchase supplier and value are 0.
                        Mov.FECHAULTIMACOMPRA = Date.Now
                        Mov.VALORULTIMACOMPRA = 0
                        Mov.RESERVASCLIENTE = 0
                        Mov.COSTOINICIALAJUSTADO = 0
                        Mov.COSTOPONDERADOFINALAJUSTADO = 0
                        Mov.COSTOINICIALAJUSTADOMES = 0
                        Mov.RESERVASINICIAL = 0
                        Mov.Save()
                    Else
                        ' If the next period already has a row, only SALDOINICIAL is recalculated;
                        ' the movements already recorded there are kept.
                        Mov.SALDOINICIAL = (Movs.SALDOINICIAL + Movs.COMPRAS + Movs.ENTRADASESPECIALES) - (Movs.VENTAS + Movs.SALIDASESPECIALES)
                        Mov.Save()
                    End If
                Loop While Movs.MoveNext


            End If




            'Recorre la tabla de movimiento de inventarios Produccion --------------------------------------

            MovsPro.Where.MES.Value = MesActual
            ' Same roll-forward as the warehouse pass, applied to the production movement table
            ' and filtered to the current period.
            MovsPro.Where.MES.Operator = WhereParameter.Operand.Equal
            MovsPro.Query.Load("AND")

            total2 = MovsPro.RowCount


            If MovsPro.RowCount > 0 Then
                'recorre los movimientos de cada bodega
                Do
                    PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                    ' Production rows are also keyed by LOTE and ROLLO, so each lot and roll of a
                    ' reference gets its own next-period row.
                    If Not MovPro.LoadByPrimaryKey(MovsPro.BODEGA, PeriodoNuevo, MovsPro.CCOSTOS, MovsPro.REFERENCIA, MovsPro.LOTE, MovsPro.ROLLO) Then
                        MovPro.AddNew()
                        MovPro.BODEGA = MovsPro.BODEGA
                        MovPro.LOTE = MovsPro.LOTE
                        MovPro.ROLLO = MovsPro.ROLLO
                        PeriodoNuevo = AñoNuevo.ToString & MesNuevo.ToString
                        MovPro.MES = PeriodoNuevo
                        MovPro.CCOSTOS = MovsPro.CCOSTOS
                        MovPro.REFERENCIA = MovsPro.REFERENCIA
                        ' Uses the same closing-quantity formula as the warehouse pass; a change
                        ' to one should be made to both.
                        MovPro.SALDOINICIAL = (MovsPro.SALDOINICIAL + MovsPro.COMPRAS + MovsPro.ENTRADASESPECIALES) - (MovsPro.VENTAS + MovsPro.SALIDASESPECIALES)
                        MovPro.COSTOINICIAL = MovsPro.COSTOINICIAL
                        MovPro.VENTAS = 0
                        MovPro.COMPRAS = 0
                        MovPro.ENTRADASESPECIALES = 0
                        MovPro.SALIDASESPECIALES = 0
                        MovPro.VALORCOMPRAS = 0
                        MovPro.VALORVENTAS = 0
                        MovPro.COMPRAS = 0
                        MovPro.COSTOPONDERADOFINAL = 0
                        MovPro.PROVEEDORULTIMACOMPRA = 0
                        MovPro.FECHAULTIMACOMPRA = Date.Now
                        MovPro.VALORULTIMACOMPRA = 0
                        MovPro.RESERVASCLIENTE = 0
                        MovPro.COSTOINICIALAJUSTADO = 0
                        MovPro.COSTOPONDERADOFINALAJUSTADO = 0
                        MovPro.COSTOINICIALAJUSTADOMES = 0
                        MovPro.RESERVASINICIAL = 0
                        MovPro.Save()
                    Else
                        ' An existing production row keeps its movements; only the opening
                        ' quantity is replaced.
                        MovPro.SALDOINICIAL = (MovsPro.SALDOINICIAL + MovsPro.COMPRAS + MovsPro.ENTRADASESPECIALES) - (MovsPro.VENTAS + MovsPro.SALIDASESPECIALES)
                        MovPro.Save()
                    End If
                Loop While MovsPro.MoveNext
            End If

            ' These lines run only after all four passes have finished. Any exception jumps to the
            ' Catch first, so this method does not change the stored period and the same month can
            ' be closed again.
            Control.Mes = MesNuevo
            Control.Año = AñoNuevo
            Control.Modificar(1)
            ' Confirmar is reached only when every write above has completed without an exception.
            Trans.Confirmar()

            ActualizarCostos(MesNuevo)
            RaiseEvent Finalizado()

        Catch ex As Exception
            ' ex.ToString includes the stack trace. MsgBox blocks the worker until the box is
            ' closed, so Cancelar runs only after that.
            MsgBox(ex.ToString)
            Trans.Cancelar()
            ' When Iniciar was started by IniciarSubproceso, this aborts the thread it is running
            ' on. Nothing after this line runs, and Finalizado is not raised.
            thr.Abort()
            Return
        End Try
    End Sub
    Public Sub ActualizarCostos(ByVal Mes As String)

    End Sub

    ''' <summary>
    ''' Reconciles every TBLAJUSTE row against stored inventory inside one outer transaction.
    ''' Returns 0 on success and 1 if an exception reaches the Catch. Each row is adjusted in
    ''' RecibirEntrada's own transaction, which catches its own errors, so a failed row does not
    ''' stop the loop; RecibirEntrada's result is not checked.
    ''' </summary>
    Public Function actualizarinventario() As Integer
        Dim Ajustes As New TBLAJUSTE
        Dim Trans As New Transacciones
        ' The connection is switched to the ConexionCierre setting before the transaction starts,
        ' and each transaction in RecibirEntrada switches it again.
        Conectar.Conexion = My.Settings.ConexionCierre
        Trans.Iniciar()

        ' LoadAll runs before the Try, so an exception while loading the adjustments reaches the
        ' caller instead of producing a return value of 1.
        Ajustes.LoadAll()
        Try
            ' Guard for the Do ... Loop While, which would otherwise read a row from an empty
            ' table.
            If Ajustes.RowCount > 0 Then
                Do
                    'Procedemos a insertar los saldos por registro
                    RecibirEntrada(Ajustes.BODEGA, Ajustes.REFERENCIA, Ajustes.CANTIDAD, Ajustes.MES)
                Loop While Ajustes.MoveNext
            End If
            Trans.Confirmar()
            Return 0
        Catch ex As Exception
            Trans.Cancelar()
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Brings one stored balance to a counted quantity by posting the difference as a special exit
    ''' or special entry document. It also updates the movement row for the same warehouse, period,
    ''' cost center and reference. Returns 1 when a document was written. Returns 0 for an unknown
    ''' product, a balance that already matches, or a write that failed and was rolled back.
    ''' </summary>
    Public Function RecibirEntrada(ByVal Bodega As String, ByVal Referencia As String, ByVal Cantidad As Double, ByVal Mes As String) As Integer
        ' The warehouse code gets two leading zeros before any lookup, so 5 becomes 005; callers
        ' pass it without the prefix.
        Bodega = "00" & Bodega
        Dim Movimientos As New Movimientos
        Conectar.Conexion = My.Settings.ConexionCierre
        Dim SaldoInventarios As Decimal
        Dim DifCantidad As Decimal
        Dim Producto As New Productos
        ' Unknown references are skipped. The product is loaded because its Ccostos completes the
        ' movement key.
        If Producto.ValidarExistencia(Referencia) Then
            Producto.CargarProducto(Referencia)
            If Movimientos.ValidarExistencia(Bodega, Mes, Producto.Ccostos, Referencia) Then
                ' Read from the Movimientos fields right after ValidarExistencia returns True,
                ' with the same formula as the closing: opening plus special entries plus
                ' purchases, minus special exits and sales.
                SaldoInventarios = ((Movimientos.SaldoInicial + Movimientos.EntradasEspeciales + Movimientos.Compras) - (Movimientos.SalidasEspeciales + Movimientos.Ventas))
                ' Example: stored 12, counted 9 gives DifCantidad 3, posted as a special exit.
                ' Counted 15 gives 3, posted as a special entry. Counted 12 posts nothing.
                If SaldoInventarios > Cantidad Then
                    DifCantidad = SaldoInventarios - Cantidad

                    ' Each adjustment has its own transaction, so a failure rolls back only this
                    ' product's header, detail and movement change, and the Catch turns it into a
                    ' 0 result.
                    Dim Trans2 As New Transacciones
                    Conectar.Conexion = My.Settings.ConexionCierre
                    Trans2.Iniciar()
                    Try
                        'Procedemos a Agregar una salida especial Por la diferencia
                        'Procedemos a insertar los saldos por registro
                        Dim Encabezado As New SalidasEspeciales
                        Dim Detalle As New DetallesSalidasEspeciales
                        Dim Movs As New Movimientos
                        'Creamos la factura
                        With Encabezado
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
                            .Espera = 0
                            .Anulado = False
                            .FechaCreacion = Date.Now()
                            .ClaveUsuario = "Belmezo"
                            .Observaciones = "Ajuste Salida generado por Belmezo"
                            .NumeroDocumentoEspera = ""
                            .Zona = "-"
                            .InsertarEncabezado()
                        End With
                        With Detalle
                            ' The detail's Numero comes from UltimaInsertada2, which is called
                            ' after InsertarEncabezado so that the header exists when it is read.
                            .Numero = Encabezado.UltimaInsertada2(Conectar.Conexion)
                            .Referencia = Referencia
                            Producto.CargarProducto(Referencia)
                            .Descripcion = Producto.Nombre
                            .Cantidad = DifCantidad
                            .Valor = 0
                            .Descuento = 0
                            .TarifaIva = 0
                            .Ensamblado = 0
                            .Anulado = 0
                            .Observacion = ""
                            .Factura = ""
                            .Ccostos = Producto.Ccostos
                            .Serie = ""
                            .InsertarDetalle()
                        End With
                        ' The movement row is checked again inside the transaction. Adding
                        ' DifCantidad to SalidasEspeciales brings the computed balance down to the
                        ' counted quantity, for example 12 - 3 = 9.
                        If Movs.ValidarExistencia(Bodega, Mes, Producto.Ccostos, Referencia) Then
                            Movs.SalidasEspeciales = Movs.SalidasEspeciales + DifCantidad
                            Movs.Modificar(Bodega, Mes, Producto.Ccostos, Referencia)
                        Else
                            ' If the row is missing at this point, a new one is inserted holding
                            ' only the exit quantity and a last-purchase date of now.
                            Movs.Bodega = Bodega
                            Movs.Mes = Mes
                            Movs.Ccostos = Producto.Ccostos
                            Movs.Referencia = Referencia
                            Movs.SalidasEspeciales = DifCantidad
                            Movs.FechaUltimaCompra = Date.Now
                            Movs.Insertar()
                        End If
                        Trans2.Confirmar()
                        Return 1
                    Catch ex As Exception
                        Trans2.Cancelar()
                        Return 0
                    End Try
                Else
                    ' When the two are equal, control reaches the empty Else and the function ends
                    ' without a Return, so it returns 0, the same as the error paths.
                    If SaldoInventarios < Cantidad Then
                        ' Example: balance 12, counted 15 gives DifCantidad 3. Adding it to
                        ' EntradasEspeciales raises the computed balance to 15.
                        DifCantidad = Cantidad - SaldoInventarios

                        Dim Trans2 As New Transacciones
                        Conectar.Conexion = My.Settings.ConexionCierre
                        Trans2.Iniciar()
                        Try
                            'Procedemos a Agregar una entrada especial Por la diferencia
                            'Procedemos a insertar los saldos por registro
                            Dim Encabezado As New EntradasEspeciales
                            Dim Detalle As New DetallesEntradasEspeciales
                            Dim Movs As New Movimientos
                            'Creamos la factura

                            With Encabezado
                                .Mes = Mes
                                .Anulado = False
                                .Fecha = Date.Now
                                .PlanProd = 0
                                .CodigoProd = ""
                                .CuentaDebito = ""
                                .CuentaCredito = ""
                                .Valor = 0
                                .Bodega = Bodega
                                .Espera = 0
                                .Anulado = False
                                .FechaCreacion = Date.Now()
                                .ClaveUsuario = "Belmezo"
                                .Observaciones = "Ajuste Entrada generado por Belmezo"
                                .NumeroDocumentoEspera = ""
                                .Zona = ""
                                .InsertarEncabezado()
                            End With
                            With Detalle
                                ' As in the exit branch, this is read only after the header has
                                ' been inserted.
                                .Numero = Encabezado.UltimaInsertada2(Conectar.Conexion)
                                .Referencia = Referencia
                                Producto.CargarProducto(Referencia)
                                .Descripcion = Producto.Nombre
                                .Cantidad = DifCantidad
                                .Valor = 0
                                .Descuento = 0
                                .TarifaIva = 0
                                .Ensamblado = 0
                                .Anulado = 0
                                .Observacion = ""
                                .Factura = ""
                                .Ccostos = Producto.Ccostos
                                .Serie = ""
                                .InsertarDetalle()
                            End With
                            If Movs.ValidarExistencia(Bodega, Mes, Producto.Ccostos, Referencia) Then
                                Movs.EntradasEspeciales = Movs.EntradasEspeciales + DifCantidad
                                Movs.Modificar(Bodega, Mes, Producto.Ccostos, Referencia)
                            Else
                                Movs.Bodega = Bodega
                                Movs.Mes = Mes
                                Movs.Ccostos = Producto.Ccostos
                                Movs.Referencia = Referencia
                                Movs.EntradasEspeciales = DifCantidad
                                Movs.FechaUltimaCompra = Date.Now
                                Movs.Insertar()
                            End If
                            Trans2.Confirmar()
                            Return 1

                        Catch ex As Exception
                            Trans2.Cancelar()
                            Return 0
                        End Try
                    Else
                        'No hacemos nada ya que la cantidad es correcta
                    End If
                End If
            Else
                'El inventario no se encuentra , procedemos a crearlo
                DifCantidad = Cantidad
                ' With no movement row for this key, the whole counted quantity is posted as a
                ' special entry, so the balance afterwards starts from that quantity.
                Dim Trans2 As New Transacciones
                Conectar.Conexion = My.Settings.ConexionCierre
                Trans2.Iniciar()
                Try
                    'Procedemos a Agregar una entrada especial Por la diferencia
                    'Procedemos a insertar los saldos por registro
                    Dim Encabezado As New EntradasEspeciales
                    Dim Detalle As New DetallesEntradasEspeciales
                    Dim Movs As New Movimientos
                    'Creamos la factura

                    With Encabezado
                        .Mes = Mes
                        .Anulado = False
                        .Fecha = Date.Now
                        .PlanProd = 0
                        .CodigoProd = ""
                        .CuentaDebito = ""
                        .CuentaCredito = ""
                        .Valor = 0
                        .Bodega = Bodega
                        .Espera = 0
                        .Anulado = False
                        .FechaCreacion = Date.Now()
                        .ClaveUsuario = "Belmezo"
                        .Observaciones = "Ajuste Entrada generado por Belmezo"
                        .NumeroDocumentoEspera = ""
                        .Zona = ""
                        .InsertarEncabezado()
                    End With
                    With Detalle
                        .Numero = Encabezado.UltimaInsertada2(Conectar.Conexion)
                        .Referencia = Referencia
                        Producto.CargarProducto(Referencia)
                        .Descripcion = Producto.Nombre
                        .Cantidad = DifCantidad
                        .Valor = 0
                        .Descuento = 0
                        .TarifaIva = 0
                        .Ensamblado = 0
                        .Anulado = 0
                        .Observacion = ""
                        .Factura = ""
                        .Ccostos = Producto.Ccostos
                        .Serie = ""
                        .InsertarDetalle()
                    End With
                    ' This normally takes the insert branch, which creates the row with
                    ' EntradasEspeciales equal to the counted quantity. The update branch applies
                    ' only if a row has appeared since the check above.
                    If Movs.ValidarExistencia(Bodega, Mes, Producto.Ccostos, Referencia) Then
                        Movs.EntradasEspeciales = Movs.EntradasEspeciales + DifCantidad
                        Movs.Modificar(Bodega, Mes, Producto.Ccostos, Referencia)
                    Else
                        Movs.Bodega = Bodega
                        Movs.Mes = Mes
                        Movs.Ccostos = Producto.Ccostos
                        Movs.Referencia = Referencia
                        Movs.EntradasEspeciales = DifCantidad
                        Movs.FechaUltimaCompra = Date.Now
                        Movs.Insertar()
                    End If
                    Trans2.Confirmar()
                    Return 1
                Catch ex As Exception
                    Trans2.Cancelar()
                    Return 0
                End Try
            End If
        Else
            ' Unknown reference: nothing is posted and 0 is returned.
            Return 0
        End If
    End Function

End Class
