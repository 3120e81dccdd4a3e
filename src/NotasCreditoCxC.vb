' Holds one note header in private fields exposed as properties, and copies it to and from
' TBLNOTASCREDITOCXC rows through MyGeneration dOOdads entity calls. Callers either set the
' properties and then call InsertarEncabezado or ModificarEncabezado, or call CargarEncabezado to
' fill the fields from a stored row. Each method creates its own entity object, so no row or query
' state carries over between calls; the fields are the only shared state. The listing and
' existence methods never read or change the fields.
Imports System.Data
Imports System.Data.SqlClient
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class NotasCreditoCxC
#Region "Variables"
    ''' <summary>
    ''' The fields hold one header row; CargarEncabezado or the property setters fill them, and
    ''' InsertarEncabezado and ModificarEncabezado read them.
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
    Private _Zona As String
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
    Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property
#End Region
#Region "Metodo Insertar Encabezado"
    ''' <summary>
    ''' Appends a new row, copies every persisted field into it, including Numero and Mes, and
    ''' writes it with Save. Callers can use ValidarExistencia first to learn whether the Numero is
    ''' already stored.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim Encabezado As New TBLNOTASCREDITOCXC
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
            .ZONA = _Zona
            .Save()
        End With
    End Sub
#End Region
#Region "Metodo Modificar Encabezado"
    ''' <summary>
    ''' Loads the row whose key is the given Numero and replaces its other columns with the fields.
    ''' Numero and Mes are not assigned, so the stored key and month stay as they were. Load and
    ''' edit the fields first, for example with CargarEncabezado, because every other column is
    ''' overwritten.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim Encabezado As New TBLNOTASCREDITOCXC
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
            .ZONA = _Zona
            .Save()
        End With
    End Sub
#End Region
#Region "Metodo Eliminar"
    ''' <summary>
    ''' Keeps the row and only sets Anulado before saving. The header therefore still appears in
    ''' ListarTodos and ListarPorNumero.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim Encabezado As New TBLNOTASCREDITOCXC
        With Encabezado
            .LoadByPrimaryKey(Referencia)
            .Anulado = 1
            .Save()
        End With
    End Sub
#End Region
#Region "Metodo Validar Existencia"
    ''' <summary>
    ''' Returns True when LoadByPrimaryKey found a row, judged by RowCount. The fields of this
    ''' object are left unchanged.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim Encabezado As New TBLNOTASCREDITOCXC
        Encabezado.LoadByPrimaryKey(Numero)
        If Encabezado.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
#Region "Metodo Listar Todos Los Encabezados"
    ''' <summary>
    ''' Loads every row with no filter, sorts by numero descending, and returns a new DataTable
    ''' built from the entity's default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Encabezado As New TBLNOTASCREDITOCXC
        With Encabezado
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
#End Region
#Region "Metodo Listar En Le Grid Encabezado Por Numero"
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim Encabezado As New TBLNOTASCREDITOCXC
        With Encabezado
            ' Wraps the text in % wildcards so LIKE matches it anywhere. For example, "12" becomes
            ' "%12%", which matches "120" and "A12". An empty string becomes "%%" and matches
            ' every non-null numero.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Like
            ' Sorts ascending here, while ListarTodos sorts descending.
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
#End Region
#Region "Metodo Cargar Encabezado"
    ''' <summary>
    ''' Copies the row found by Numero into the fields, so property reads and a later
    ''' ModificarEncabezado see the stored values. TrasladoGM is not loaded and keeps its previous
    ''' value.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim Encabezado As New TBLNOTASCREDITOCXC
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
            _Zona = .ZONA
        End With
    End Sub
#End Region
#Region "Metodo Cargar Tabla Generica"
    ''' <summary>
    ''' Passes the SQL text and table name unchanged to TBLRECIBOSCAJA.CargarDataTableGenerico and
    ''' returns its result.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim TablaRecibosCaja As New TBLRECIBOSCAJA
        Return TablaRecibosCaja.CargarDataTableGenerico(Sql, NombreTabla)
    End Function
#End Region
#Region "Metodo Llenar Combo Generico"
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim TablaRecibosCaja As New TBLRECIBOSCAJA
        Return TablaRecibosCaja.NombreColumnasGenerico(NombreTabla)
    End Function
#End Region
End Class
