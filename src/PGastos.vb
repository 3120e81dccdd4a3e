''' <summary>
''' Holds one expense header of TBLPGASTOS1, keyed by Numero, and copies it between its fields and
''' the database through the dOOdads-based table class in CapaDatos. Setters stage values.
''' InsertarEncabezado writes them into a new row, ModificarEncabezado writes them into the row
''' loaded for a given number, and CargarEncabezado reads a stored row back into the fields.
''' Eliminar and ValidarExistencia act on a number passed in, and the two list functions return
''' detached DataTables. Every method opens its own table instance, so no database state is kept
''' between calls.
''' </summary>
Public Class PGastos

    Private _Numero As String
    Private _Mes As String
    Private _Anulado As Integer
    Private _Fecha As Date
    Private _Nit As String
    Private _Vencimiento As Date
    Private _Factura As String
    Private _CuentaContable As String
    Private _Valor As Decimal
    Private _Espera As Integer
    Private _FechaCreacion As Date
    Private _ClaveUsuario As String
    Private _TrasladoGM As Integer
    Private _NumeroDocumentoEspera As String
    Private _Zona As String

    ''' <summary>
    ''' Leaves every field at its type default until it is set or loaded: Nothing for strings, zero
    ''' for numbers and Date.MinValue for dates.
    ''' </summary>
    Sub New()

    End Sub

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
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

    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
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

    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Value As String)
            _Factura = Value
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

    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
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

    Public Property Vencimiento() As Date
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As Date)
            _Vencimiento = Value
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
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

    Public Sub InsertarEncabezado()

        Dim loTable As New CapaDatos.TBLPGASTOS1
        With loTable

            ' AddNew starts a blank row and Save inserts it. Numero is written here and is the
            ' primary key that ModificarEncabezado, Eliminar, ValidarExistencia and
            ' CargarEncabezado later load by.
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Factura = _Factura
            .Vencimiento = _Vencimiento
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

    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim loTable As New CapaDatos.TBLPGASTOS1
        With loTable

            ' Loads the row by the number argument rather than _Numero, so the caller picks the
            ' target. Numero and Mes are not written, so they keep their stored values while the
            ' fields assigned below are overwritten from this object.
            .LoadByPrimaryKey(Numero)

            .Anulado = _Anulado
            .Fecha = _Fecha
            .Nit = _Nit
            .Factura = _Factura
            .Vencimiento = _Vencimiento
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

    Public Sub Eliminar(ByVal Numero As String)

        Dim loTable As New CapaDatos.TBLPGASTOS1
        With loTable

            ' Loads the header with this key, marks it deleted and saves, without reading or
            ' changing the fields of this object.
            .LoadByPrimaryKey(Numero)
            .MarkAsDeleted()
            .Save()

        End With
    End Sub

    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim loTable As New CapaDatos.TBLPGASTOS1
        ' A primary-key load returns at most one row, so RowCount is 1 for an existing number and
        ' 0 otherwise, which maps directly to True or False.
        loTable.LoadByPrimaryKey(Numero)

        With loTable

            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim loTable As New CapaDatos.TBLPGASTOS1

        With loTable

            ' Loads every header with no filter, highest number first. ToTable returns a detached
            ' copy, so changes to the result are not saved.
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable

        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim loTable As New CapaDatos.TBLPGASTOS1

        With loTable

            ' Wraps the text in % wildcards so LIKE matches it anywhere in the number: searching
            ' 12 finds 12, 0120 and A12B. A % or _ inside the search text also acts as a wildcard,
            ' and an empty string becomes %% and matches every non-null number.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            ' Results are sorted ascending, unlike ListarTodos, which sorts descending.
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable

        End With
    End Function

    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim loTable As New CapaDatos.TBLPGASTOS1

        With loTable
            ' Fills the fields from the row with this key, including Numero and Mes, which
            ' ModificarEncabezado later leaves unchanged in the table.
            .LoadByPrimaryKey(Numero)

            _Numero = .Numero
            _Mes = .Mes
            _Anulado = .Anulado
            _Fecha = .Fecha
            _Nit = .Nit
            _CuentaContable = .Cuentacontable
            _Factura = .Factura
            _Vencimiento = .Vencimiento
            _Valor = .Valor
            _Espera = .Espera
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _NumeroDocumentoEspera = .NUM_DOC_ESPERA
            _Zona = .ZONA

        End With
    End Sub
End Class
