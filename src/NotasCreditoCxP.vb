' Holds one note header in private fields exposed as properties, and copies it to and from
' TBLNOTASCREDITOCXP rows through MyGeneration dOOdads entity calls. Insert, modify, load, list
' and existence checks work field by field like the receivable-side class, without a Zona column.
' Eliminar also reaches outside the header: after annulling it, Eliminar walks the note's detail
' rows in TBLDETALLESNOTASCREDITOCXP and adjusts each referenced invoice's Debitos through
' CuentasxPagar. Each method creates its own entities, so the fields are the only state shared
' between calls.
Imports System.Data
Imports System.Data.SqlClient
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class NotasCreditoCxP

#Region "Variables"
    ''' <summary>
    ''' The fields hold one header row; CargarEncabezado or the property setters fill them, and the
    ''' insert and modify methods read them.
    ''' </summary>
    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Boolean
    Private _Espera As Integer
    Private _Nit As String
    Private _Fecha As DateTime
    Private _Valor As Decimal
    Private _FechaCreacion As DateTime
    Private _ClaveUsuario As String
    Private _TrasladoGM As Integer
    Private _NumeroDocumentoEspera As String
    Private _CuentaContable As String
#End Region

#Region "Propiedades"
    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property
    Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property
    Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property
    Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property
    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property
    Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As DateTime)
            _FechaCreacion = Value
        End Set
    End Property
    Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property
    Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property
    Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property
    Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
    End Property
#End Region

#Region "Metodo Insertar Encabezado"
    ''' <summary>
    ''' Appends a new row and saves every persisted field, including Numero and Mes. TrasladoGM is
    ''' not written.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Encabezado As New TBLNOTASCREDITOCXP
        With Encabezado
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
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
#End Region

#Region "Metodo Modificar Encabezado"
    ''' <summary>
    ''' Overwrites the row found by Numero with the fields. Numero and Mes are not assigned, so the
    ''' stored key and month are kept.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Encabezado As New TBLNOTASCREDITOCXP
        With Encabezado
            .LoadByPrimaryKey(Numero)
            .Anulado = _Anulado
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
#End Region

#Region "Metodo Eliminar"
    ''' <summary>
    ''' Annuls the header, then reverses the note's effect on each invoice named in its detail rows.
    ''' The detail rows themselves are read but not changed.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        ' Reuses one CuentasxPagar object for all detail rows. Each pass reloads it with
        ' CargarEncabezado before changing Debitos, so values never carry from one invoice to the
        ' next.
        Dim ObjFacturasC As New CuentasxPagar
        Dim Enc As New TBLNOTASCREDITOCXP
        With Enc
            ' Saves the header as annulled before any invoice is touched. If a later step throws,
            ' this change and any earlier invoice updates are already saved.
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
            Dim ObjDetallePago As New TBLDETALLESNOTASCREDITOCXP
            With ObjDetallePago
                ' Selects detail rows whose Numero equals the note's number exactly, processed in
                ' ascending id order.
                .Where.Numero.Value = Numero
                .Where.Numero.Operator = WhereParameter.Operand.Equal
                .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
                .Query.Load("AND")
            End With
            ' This guard is needed because the Do...Loop While body runs once before MoveNext is
            ' tested. With no detail rows there would be no current row to read.
            If ObjDetallePago.RowCount > 0 Then
                Do
                    ' Naturaleza 2 subtracts the detail Valor from Debitos; any other value adds
                    ' it. For example, with Debitos 500 and Valor 100, a type-2 row leaves 400 and
                    ' any other row leaves 600.
                    If ObjDetallePago.Naturaleza = 2 Then
                        ' Looks up the invoice by the detail's Factura combined with the header's
                        ' Mes and Nit, not values from the detail row.
                        ObjFacturasC.CargarEncabezado(ObjDetallePago.Factura, Enc.Mes, Enc.Nit)
                        ObjFacturasC.Debitos -= ObjDetallePago.Valor
                        ObjFacturasC.ModificarEncabezado(ObjDetallePago.Factura, Enc.Mes, Enc.Nit)
                    Else
                        ObjFacturasC.CargarEncabezado(ObjDetallePago.Factura, Enc.Mes, Enc.Nit)
                        ObjFacturasC.Debitos += ObjDetallePago.Valor
                        ObjFacturasC.ModificarEncabezado(ObjDetallePago.Factura, Enc.Mes, Enc.Nit)
                    End If
                Loop While ObjDetallePago.MoveNext
            End If
        End With
    End Sub
#End Region

#Region "Metodo Validar Existencia"
    ''' <summary>
    ''' Returns True when LoadByPrimaryKey found a row, judged by RowCount. The fields are
    ''' untouched.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Encabezado As New TBLNOTASCREDITOCXP
        Encabezado.LoadByPrimaryKey(Numero)
        If Encabezado.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Metodo Listar Todos Los Encabezados"
    Public Function ListarTodos() As DataTable
        Dim Encabezado As New TBLNOTASCREDITOCXP
        With Encabezado
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
#End Region

#Region "Metodo Listar En Le Grid Encabezado Por Numero"
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Encabezado As New TBLNOTASCREDITOCXP
        With Encabezado
            ' Applies a LIKE match anywhere in numero. For example, "7" becomes "%7%". An empty
            ' string matches every non-null numero.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
#End Region

#Region "Metodo Cargar Encabezado"
    ''' <summary>
    ''' Fills the fields from the stored row, so a following ModificarEncabezado writes back
    ''' unchanged values except for those edited in between.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Encabezado As New TBLNOTASCREDITOCXP
        With Encabezado
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _CuentaContable = .Cuentacontable
            _Valor = .Valor
            _Espera = .Espera
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
        End With
    End Sub
#End Region

#Region "Metodo Cargar Tabla Generica"
    ''' <summary>
    ''' Delegates the SQL text and table name unchanged to TBLRECIBOSCAJA.CargarDataTableGenerico.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim TablaRecibosCaja As New TBLRECIBOSCAJA
        Return TablaRecibosCaja.CargarDataTableGenerico(Sql, NombreTabla)
    End Function
#End Region

#Region "Metodo Llenar Combo Generico"
    ''' <summary>
    ''' Delegates to TBLRECIBOSCAJA.NombreColumnasGenerico for the named table.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim TablaRecibosCaja As New TBLRECIBOSCAJA
        Return TablaRecibosCaja.NombreColumnasGenerico(NombreTabla)
    End Function
#End Region
End Class
