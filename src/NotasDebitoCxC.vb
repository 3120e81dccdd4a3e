' Holds one CxC debit-note header in memory and moves it to and from the TBLNOTASDEBITOCXC table
' through the dOOdads data class in CapaDatos. Callers either fill the properties and call
' InsertarEncabezado to add a row, or call CargarEncabezado to fill the properties from a stored
' row, change them, and then call ModificarEncabezado with the same number. Each data method
' builds its own data-class instance, so the private fields are the only state kept from one call
' to the next. Eliminar keeps the row and only flags it as annulled, and the listing methods
' return DataTables.
Imports System.Data.SqlClient
Imports MyGeneration.dOOdads

Imports CapaDatos

#Region "NotasDebitoCxC"
Public Class NotasDebitoCxC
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
    ''' Held only in memory: no method in this class writes this value to the table or reads it
    ''' back.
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

    Private _Zona As String
    Public Property Zona() As String
        Get
            Return (_Zona)
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds one new row from the current field values without checking whether Numero already
    ''' exists; call ValidarExistencia first to detect a duplicate.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        With oNotasDebitoCxC
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            ' CInt(True) in VB gives -1, so an annulled header is stored as -1 and a live one as
            ' 0.
            .Anulado = CInt(_Anulado)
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

    ''' <summary>
    ''' Loads the row whose primary key is Numero and overwrites every column except Numero and Mes,
    ''' so those two keep their stored values even if the properties were changed. Fields never set
    ''' keep their defaults (Nothing, 0, False) and those defaults replace the stored data, so fill
    ''' the object with CargarEncabezado before editing.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        With oNotasDebitoCxC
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
            .ZONA = _Zona
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Does not delete the row: it sets Anulado to 1 and saves, so the note still appears in
    ''' ListarTodos and ListarPorNumero. CargarEncabezado reads any nonzero value as True, so both 1
    ''' from here and -1 from InsertarEncabezado load as annulled.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        With oNotasDebitoCxC
            .LoadByPrimaryKey(Referencia)
            .Anulado = 1
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the primary-key lookup finds at least one row; annulled notes still count as
    ''' existing.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        oNotasDebitoCxC.LoadByPrimaryKey(Numero)
        If oNotasDebitoCxC.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        With oNotasDebitoCxC
            ' Loads every row, annulled ones included, sorted by numero descending;
            ' DefaultView.ToTable returns a separate DataTable built from the loaded view.
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
            Return (.DefaultView.ToTable)
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        With oNotasDebitoCxC
            ' Wrapping the text in % makes this a substring match: searching 12 returns 012, 120
            ' and 512 alike. An empty string gives %%, which matches every non-null number.
            .Where.Numero.Value = "%" & Numero & "%"
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
            Return (.DefaultView.ToTable)
        End With
    End Function


    ''' <summary>
    ''' Fills the fields from the stored row. TrasladoGM is not read, so it keeps whatever value it
    ''' already had.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim oNotasDebitoCxC As New CapaDatos.TBLNOTASDEBITOCXC
        With oNotasDebitoCxC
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
            Me._Zona = .ZONA
        End With
    End Sub

    ''' <summary>
    ''' These two helpers only pass their arguments to a TBLRECIBOSCAJA instance and return its
    ''' result unchanged.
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
