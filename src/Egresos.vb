' Mirrors one header row of TBLEGRESOS in the class's fields: InsertarEncabezado and
' ModificarEncabezado copy the fields into a fresh entity and save it, and CargarEncabezado copies
' a stored row back into them. Each method creates its own entity, so the fields are the only
' state shared between calls; callers fill them before inserting or modifying and read them after
' loading. Anulado is a Boolean here but an integer in the table, converted in both directions.
' Eliminar keeps the row and flags it as void, and the listing methods return DataTables without
' touching the fields.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class Egresos

#Region "PROPIEDADES"
    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Private _Elaboro As String
    Public Property Elaboro() As String
        Get
            Return _Elaboro
        End Get
        Set(ByVal value As String)
            _Elaboro = value
        End Set
    End Property


    Private _Autorizo As String
    Public Property Autorizo() As String
        Get
            Return _Autorizo
        End Get
        Set(ByVal value As String)
            _Autorizo = value
        End Set
    End Property

    Private _Reviso As String
    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal value As String)
            _Reviso = value
        End Set
    End Property

    Private _Periodo As String
    Public Property Periodo() As String
        Get
            Return _Periodo
        End Get
        Set(ByVal value As String)
            _Periodo = value
        End Set
    End Property

    Private _Mes As String
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal value As String)
            _Mes = value
        End Set
    End Property

    Private _Banco As String
    Public Property Banco() As String
        Get
            Return _Banco
        End Get
        Set(ByVal value As String)
            _Banco = value
        End Set
    End Property


    ''' <summary>
    ''' Held as Boolean but stored as an integer column; the conversion happens in
    ''' InsertarEncabezado, ModificarEncabezado and CargarEncabezado.
    ''' </summary>
    Private _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
        End Set
    End Property

    Private _Fecha As DateTime
    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal value As DateTime)
            _Fecha = value
        End Set
    End Property

    Private _FechaCobro As DateTime
    Public Property FechaCobro() As DateTime
        Get
            Return _FechaCobro
        End Get
        Set(ByVal value As DateTime)
            _FechaCobro = value
        End Set
    End Property


    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property

    Private _Opciones As Integer
    Public Property Opciones() As Integer
        Get
            Return _Opciones
        End Get
        Set(ByVal value As Integer)
            _Opciones = value
        End Set
    End Property

    Private _FormaPago As Integer
    Public Property FormaPago() As Integer
        Get
            Return _FormaPago
        End Get
        Set(ByVal value As Integer)
            _FormaPago = value
        End Set
    End Property


    Private _Cheque As String
    Public Property Cheque() As String
        Get
            Return _Cheque
        End Get
        Set(ByVal value As String)
            _Cheque = value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Private _Espera As Integer
    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal value As Integer)
            _Espera = value
        End Set
    End Property

    Private _FechaCreacion As DateTime
    Public Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As DateTime)
            _FechaCreacion = value
        End Set
    End Property

    Private _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal value As String)
            _ClaveUsuario = value
        End Set
    End Property

    Private _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal value As Integer)
            _TrasladoGM = value
        End Set
    End Property

    Private _NumeroDocumentoEspera As String
    Public Property NumeroDocumentoEspera() As String
        Get
            Return _NumeroDocumentoEspera
        End Get
        Set(ByVal value As String)
            _NumeroDocumentoEspera = value
        End Set
    End Property

    Private _Zona As String
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property

    Private _Documento As String
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal value As String)
            _Documento = value
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Creates a new row, writes every field including Numero and Mes, and saves. Numero is the
    ''' value the other methods pass to LoadByPrimaryKey, so it must be set before this call.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim oEgr As New TBLEGRESOS
        With oEgr
            .AddNew()
            .Numero = _Numero
            .Mes = _Mes
            ' Follows VB conversion rules: True becomes -1 and False becomes 0.
            .Anulado = CType(_Anulado, Int32)
            .Fecha = _Fecha
            .Nit = _Nit
            .Fechacobro = _FechaCobro
            .Opciones = _Opciones
            .Cheque = _Cheque
            .Formapago = _FormaPago
            .Banco = _Banco
            .PERIODO = _Periodo
            ' Goes through the Elaboro property, whose getter just returns _Elaboro, so the value
            ' is the same.
            .ELABORO = Elaboro
            .AUTORIZO = _Autorizo
            .REVISO = _Reviso
            .Valor = _Valor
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
    ''' Loads the row with the given number and rewrites every column except Numero and Mes, which
    ''' keep their stored values.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim oEgr As New TBLEGRESOS
        With oEgr
            .LoadByPrimaryKey(Numero)
            .Anulado = CType(_Anulado, Int32)

            .Fecha = _Fecha
            .Nit = _Nit
            .Fechacobro = _FechaCobro
            .Opciones = _Opciones
            .Cheque = _Cheque
            .Formapago = _FormaPago
            .Banco = _Banco
            .PERIODO = _Periodo
            .ELABORO = Elaboro
            .AUTORIZO = _Autorizo
            .REVISO = _Reviso
            .Valor = _Valor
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
    ''' Sets Anulado to 1 and saves instead of deleting, so the row stays in the table,
    ''' ValidarExistencia still returns True for it and ListarTodos still shows it.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        Dim oEgr As New TBLEGRESOS
        With oEgr
            .LoadByPrimaryKey(Numero)
            .Anulado = 1
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the key lookup loaded a row, whether or not that row is voided.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim oEgr As New TBLEGRESOS
        oEgr.LoadByPrimaryKey(Numero)
        If oEgr.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Sorts by numero descending with no filter, so voided headers are included.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim oEgr As New TBLEGRESOS
        With oEgr
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Delegates entirely to the entity's ListarEgresosPorNumero; no fields are read or set.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim oEgr As New TBLEGRESOS
        Return oEgr.ListarEgresosPorNumero(Numero)
    End Function

    ''' <summary>
    ''' Uses LIKE with the text as given and adds no % wildcards, so a plain value matches only that
    ''' exact NIT, while "900%" would match every NIT starting with 900. Results are sorted by
    ''' numero ascending.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        Dim oEgr As New TBLEGRESOS
        With oEgr
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies every column of the row with this number into the fields, overwriting all of them, so
    ''' a later ModificarEncabezado writes the same values back unless the caller changes them.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim oEgr As New TBLEGRESOS
        With oEgr
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Mes = .Mes
            ' Any nonzero stored value becomes True, so both 1 from Eliminar and -1 from a True
            ' written by InsertarEncabezado read back as voided.
            _Anulado = CType(.Anulado, Boolean)
            _Fecha = .Fecha
            _Nit = .Nit
            _FechaCobro = .Fechacobro
            _Opciones = .Opciones
            _Cheque = .Cheque
            _FormaPago = .Formapago
            _Banco = .Banco
            _Periodo = .PERIODO
            Elaboro = .ELABORO
            _Autorizo = .AUTORIZO
            _Reviso = .REVISO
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
