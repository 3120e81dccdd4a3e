' Holds one expense header in private fields and maps it to the TBLGASTOS table through the
' CapaDatos entity, keyed by Numero. The usual flow is to set the properties and call
' InsertarEncabezado, or call CargarEncabezado to fill the fields from a row, change some of them
' and call ModificarEncabezado. Eliminar does not remove the row; it sets Anulado to 1. Each
' method uses its own new entity, so the fields are the only state shared between calls. The list
' functions return DataTables, either from the entity's query or from ListarComprasPorNumero.
Imports CapaDatos

Public Class Gastos

#Region "Propiedades"

    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Private _Mes As String
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as an Integer flag; Eliminar writes 1 into it to mark the header as annulled.
    ''' </summary>
    Private _Anulado As Integer
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property

    ''' <summary>
    ''' DateTime fields that are never set hold DateTime.MinValue and are written as such by the
    ''' insert and update methods.
    ''' </summary>
    Private _Fecha As DateTime
    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    Private _Factura As String
    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Value As String)
            _Factura = Value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal Value As Integer)
            _Espera = Value
        End Set
    End Property

    Private _FechaCreacion As DateTime
    Public Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As DateTime)
            _FechaCreacion = Value
        End Set
    End Property

    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property

    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property

    Private _Vencimiento As DateTime
    Public Property Vencimiento() As DateTime
        Get
            Return _Vencimiento
        End Get
        Set(ByVal Value As DateTime)
            _Vencimiento = Value
        End Set
    End Property

    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property

    Private _NumeroDocumentoEspera As String
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal Value As String)
            _NumeroDocumentoEspera = Value
        End Set
    End Property

    Private _Zona As String
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property

    Private _Documento As String
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Copies the header fields into a new row and saves it; the Numero given here is the key that
    ''' the lookup methods later use.
    ''' </summary>
    Public Sub InsertarEncabezado()
        With New TBLGASTOS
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
            .DOCUMENTO = _Documento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The row is found by the Numero argument; Numero and Mes keep their stored values while every
    ''' other mapped column is overwritten from the fields, so load the header first when only a few
    ''' values change.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        With New TBLGASTOS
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
            .DOCUMENTO = _Documento
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Soft delete: the row stays in TBLGASTOS with Anulado set to 1, so ListarTodos and
    ''' ListarPorNit, which do not filter on Anulado, still return it.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        With New TBLGASTOS
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New TBLGASTOS
            .LoadByPrimaryKey(Numero)
            ' RowCount is 1 when the number exists and 0 otherwise, whether or not the header is
            ' annulled.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        With New TBLGASTOS
            ' Sorts on the literal column name "numero" rather than a ColumnNames constant,
            ' descending, so the highest numbers come first.
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        With New TBLGASTOS
            ' Exact match on Nit rather than a LIKE search, with results in ascending number
            ' order.
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function


    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        With New TBLGASTOS
            ' Delegates entirely to the entity's ListarComprasPorNumero and returns its table
            ' unchanged.
            Return .ListarComprasPorNumero(Numero)
        End With
    End Function


    Public Sub CargarEncabezado(ByVal Numero As String)
        With New TBLGASTOS
            ' Copies the keyed row into the fields, including Numero and Mes, so a following
            ' ModificarEncabezado writes back the same values except those the caller has changed.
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
            _Documento = .DOCUMENTO

        End With
    End Sub

#End Region

End Class
