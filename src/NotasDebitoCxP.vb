' Holds one CxP debit-note header in memory and reads and writes it in TBLNOTASDEBITOCXP through
' the CapaDatos dOOdads class. Callers fill the properties and call InsertarEncabezado, or call
' CargarEncabezado, change the properties and call ModificarEncabezado with the same number.
' Eliminar does more than flag the note: it walks the note's detail rows in
' TBLDETALLESNOTASDEBITOCXP and, through CuentasxPagar, adjusts the Creditos total of each invoice
' those details name. Each method creates its own data objects, so the private fields are the only
' state kept between calls.
Imports System.Data.SqlClient
Imports MyGeneration.dOOdads
Imports CapaDatos

#Region "NotasDebitoCxP"
Public Class NotasDebitoCxP
    Private _Numero As String
    Public Property Numero() As String
        Get
            Return (_Numero)
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Private _Mes As String
    Public Property Mes() As String
        Get
            Return (_Mes)
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    Private _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return (_Anulado)
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Private _Fecha As DateTime
    Public Property Fecha() As DateTime
        Get
            Return (_Fecha)
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Private _Nit As String
    Public Property Nit() As String
        Get
            Return (_Nit)
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return (_Valor)
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return (_Espera)
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property

    Private _FechaCreacion As DateTime
    Public Property FechaCreacion() As DateTime
        Get
            Return (_FechaCreacion)
        End Get
        Set(ByVal Value As DateTime)
            _FechaCreacion = Value
        End Set
    End Property

    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return (_ClaveUsuario)
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Held only in memory: no method here writes this value to the table or loads it.
    ''' </summary>
    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return (_TrasladoGM)
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property

    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return (_CuentaContable)
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property

    Private _NumeroDocumentoEspera As String
    Public Property NumeroDocumentoEspera() As String
        Get
            Return (_NumeroDocumentoEspera)
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserts a new row from the fields without checking for an existing Numero; ValidarExistencia
    ''' does that check. CInt turns an annulled flag into -1 and a live one into 0.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        With oNotasDebitoCxP
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = CInt(_Anulado)
            .Fecha = _Fecha
            .Nit = _Nit
            .Valor = _Valor
            .Cuentacontable = _CuentaContable
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Keeps the stored Numero and Mes and overwrites every other column, so load the note with
    ''' CargarEncabezado before changing properties, or unset fields will replace stored values with
    ''' defaults.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        With oNotasDebitoCxP
            .LoadByPrimaryKey(Numero)
            .Anulado = CInt(_Anulado)
            .Fecha = _Fecha
            .Nit = _Nit
            .Valor = _Valor
            .Cuentacontable = _CuentaContable
            .Espera = _Espera
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .NUM_DOC_ESPERA = _NumeroDocumentoEspera
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Annuls the note and then reverses its effect on payable invoices. The header is loaded and
    ''' saved first; its Mes and Nit, still held by oNotasDebitoCxP afterwards, are used to find the
    ''' invoice for every detail row.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        Dim oCuentasxPagar As New CuentasxPagar
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        Dim oDetalles As CapaDatos.TBLDETALLESNOTASDEBITOCXP
        With oNotasDebitoCxP
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With
        ' Selects only the details whose Numero equals the note number, in ascending id order, so
        ' invoices are adjusted in that order.
        oDetalles = New CapaDatos.TBLDETALLESNOTASDEBITOCXP
        With oDetalles
            With .Where
                .Numero.Value = Numero
                .Numero.Operator = WhereParameter.Operand.Equal
            End With
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        ' The RowCount guard is needed because Do ... Loop While runs its body once before testing
        ' MoveNext; without it an empty detail set would still enter the body.
        If oDetalles.RowCount > 0 Then
            Do
                ' A detail with Naturaleza 1 has its Valor taken off the invoice's Creditos; any
                ' other Naturaleza adds it. With Creditos at 500 and a detail Valor of 200,
                ' Naturaleza 1 leaves 300 and any other value leaves 700.
                If oDetalles.Naturaleza = 1 Then
                    ' Each detail reloads its invoice by Factura plus the note's Mes and Nit,
                    ' changes Creditos, and saves it back through ModificarEncabezado with the
                    ' same three keys.
                    oCuentasxPagar.CargarEncabezado(oDetalles.Factura, oNotasDebitoCxP.Mes, oNotasDebitoCxP.Nit)
                    oCuentasxPagar.Creditos = CDec(oCuentasxPagar.Creditos - oDetalles.Valor)
                    oCuentasxPagar.ModificarEncabezado(oDetalles.Factura, oNotasDebitoCxP.Mes, oNotasDebitoCxP.Nit)
                Else
                    oCuentasxPagar.CargarEncabezado(oDetalles.Factura, oNotasDebitoCxP.Mes, oNotasDebitoCxP.Nit)
                    oCuentasxPagar.Creditos = CDec(oCuentasxPagar.Creditos + oDetalles.Valor)
                    oCuentasxPagar.ModificarEncabezado(oDetalles.Factura, oNotasDebitoCxP.Mes, oNotasDebitoCxP.Nit)
                End If

            Loop While oDetalles.MoveNext()
        End If
    End Sub

    ''' <summary>
    ''' True when the primary-key lookup returns at least one row; annulled notes still count.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        oNotasDebitoCxP.LoadByPrimaryKey(Numero)
        If oNotasDebitoCxP.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads every note, annulled ones included, highest numero first.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        With oNotasDebitoCxP
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
            Return (.DefaultView.ToTable)
        End With
    End Function

    ''' <summary>
    ''' How the number is matched is decided by the data-layer ListarNotasPorNumero; this method
    ''' only forwards the value.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim oNotasDebitoCxp As New CapaDatos.TBLNOTASDEBITOCXP
        Return oNotasDebitoCxp.ListarNotasPorNumero(Numero)
    End Function

    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        With oNotasDebitoCxP
            ' The operator is LIKE but no % is added, so the Nit must match in full unless the
            ' caller puts wildcards in it: 900 finds only 900, while 900% finds every Nit starting
            ' with 900.
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
            Return (.DefaultView.ToTable)
        End With
    End Function

    ''' <summary>
    ''' Fills every field except TrasladoGM from the stored row; CBool reads any nonzero Anulado as
    ''' True.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim oNotasDebitoCxP As New CapaDatos.TBLNOTASDEBITOCXP
        With oNotasDebitoCxP
            .LoadByPrimaryKey(Numero)
            Me._Numero = .Numero
            Me._Mes = .Mes
            Me._Anulado = CBool(.Anulado)
            Me._Fecha = .Fecha
            Me._Nit = .Nit
            Me._CuentaContable = .Cuentacontable
            Me._Valor = .Valor
            Me._Espera = .Espera
            Me._FechaCreacion = .FECHACREACION
            Me._ClaveUsuario = .CLAVEUSUARIO
            Me._NumeroDocumentoEspera = .NUM_DOC_ESPERA
        End With
    End Sub

    ''' <summary>
    ''' Both helpers only forward their arguments to a TBLRECIBOSCAJA instance and return its
    ''' result.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim oReciboCaja As New TBLRECIBOSCAJA
        Return oReciboCaja.CargarDataTableGenerico(Sql, NombreTabla)
    End Function

    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim oReciboCaja As New TBLRECIBOSCAJA
        Return oReciboCaja.NombreColumnasGenerico(NombreTabla)
    End Function
End Class
#End Region
