' Represents the header of an adjustment exit document and maps it to the TblSalidasAjustes table
' through the dOOdads entity of that name. Callers fill the properties and call InsertarEncabezado
' or ModificarEncabezado, or call CargarEncabezado to fill them from a stored header. Every method
' creates a new entity, so nothing is shared between calls except this object's properties.
' Several properties are stored under other column names: TrasladoGM goes to TRASLADO_PYG,
' PlanProd to PLANPRODUCCION, NumeroDocumentoEspera to NUM_DOC_ESPERA and CodigoProd to IDORDENP.
' The two listing methods return DataTables ordered by document number.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports CapaDatos
Public Class SalidasAjustes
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

    Private _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Boolean)
            _Anulado = Value
        End Set
    End Property

    Private _Fecha As Date
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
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

    Private _CuentaCredito As String
    Public Property CuentaCredito() As String
        Get
            Return _CuentaCredito
        End Get
        Set(ByVal Value As String)
            _CuentaCredito = Value
        End Set
    End Property

    Private _CuentaDebito As String
    Public Property CuentaDebito() As String
        Get
            Return _CuentaDebito
        End Get
        Set(ByVal Value As String)
            _CuentaDebito = Value
        End Set
    End Property

    Private _Bodega As String
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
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


    Private _FechaCreacion As Date
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As Date)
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


    Private _PuestoTrabajo As String
    Public Property PuestoTrabajo() As String
        Get
            Return _PuestoTrabajo
        End Get
        Set(ByVal Value As String)
            _PuestoTrabajo = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is Decimal while the property is String. The getter converts the decimal
    ''' to text. The setter converts text to Decimal through Visual Basic's implicit conversion, so
    ''' a non-numeric string raises an exception. The insert, update and load methods use the field
    ''' directly and skip that conversion.
    ''' </summary>
    Private _PlanProd As Decimal
    Public Property PlanProd() As String
        Get
            Return _PlanProd
        End Get
        Set(ByVal Value As String)
            _PlanProd = Value
        End Set
    End Property

    Private _Observaciones As String
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal Value As String)
            _Observaciones = Value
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

    Private _CodigoProd As String
    Public Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal Value As String)
            _CodigoProd = Value
        End Set
    End Property

    Private _Cliente As String
    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal Value As String)
            _Cliente = Value
        End Set
    End Property

    Private _Vendedor As String
    Public Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal Value As String)
            _Vendedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a header row from the properties and saves it. The Numero property is not copied into
    ''' the new row, so the number stored for it does not come from this object.
    ''' </summary>
    Public Sub InsertarEncabezado()
        Dim dtEncabezado As New TblSalidasAjustes
        With dtEncabezado
            .AddNew()
            .MES = Me.Mes
            .ANULADO = Me.Anulado
            .FECHA = Me.Fecha
            .VALOR = Me.Valor
            .BODEGA = Me.Bodega
            .CUENTACREDITO = Me.CuentaCredito
            .CUENTADEBITO = Me.CuentaDebito
            .OBSERVACIONES = Me.Observaciones
            .ESPERA = Me.Espera
            .FECHACREACION = Me.FechaCreacion
            .CLAVEUSUARIO = Me.ClaveUsuario
            .TRASLADO_PYG = Me.TrasladoGM
            .PUESTOTRABAJO = Me.PuestoTrabajo
            ' Writes the Decimal field rather than the String property, so no text conversion
            ' happens here.
            .PLANPRODUCCION = Me._PlanProd
            .NUM_DOC_ESPERA = Me.NumeroDocumentoEspera
            .ZONA = Me.Zona
            .IDORDENP = Me.CodigoProd
            .CLIENTE = Me.Cliente
            .VENDEDOR = Me.Vendedor
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the header by the Numero argument and overwrites it from the properties before saving.
    ''' Unlike the insert, the MES value on the loaded row is not replaced by the Mes property.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim dtEncabezado As New TblSalidasAjustes
        With dtEncabezado
            .LoadByPrimaryKey(Numero)
            .MES = .MES
            .ANULADO = Me.Anulado
            .FECHA = Me.Fecha
            .VALOR = Me.Valor
            .BODEGA = Me.Bodega
            .CUENTACREDITO = Me.CuentaCredito
            .CUENTADEBITO = Me.CuentaDebito
            .OBSERVACIONES = Me.Observaciones
            .ESPERA = Me.Espera
            .PUESTOTRABAJO = Me.PuestoTrabajo
            .FECHACREACION = Me.FechaCreacion
            .CLAVEUSUARIO = Me.ClaveUsuario
            .TRASLADO_PYG = Me.TrasladoGM
            .PUESTOTRABAJO = Me.PuestoTrabajo
            .PLANPRODUCCION = Me._PlanProd
            .NUM_DOC_ESPERA = Me.NumeroDocumentoEspera
            .ZONA = Me.Zona
            .IDORDENP = Me.CodigoProd
            .CLIENTE = Me.Cliente
            .VENDEDOR = Me.Vendedor
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' True when a header exists under this number, judged by the row count after the key lookup.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim dtEncabezado As New TblSalidasAjustes
        With dtEncabezado
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim dtEncabezado As New TblSalidasAjustes
        With dtEncabezado
            ' Descending order, so the highest numbers come first. ListarPorNumero sorts ascending
            ' instead.
            .Query.AddOrderBy(TblSalidasAjustes.ColumnNames.NUMERO, MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        Dim dtEncabezado As New TblSalidasAjustes
        With dtEncabezado
            ' Contains match on the number: "45" becomes "%45%", which matches "145" and "450".
            .Where.NUMERO.Value = String.Format("%{0}%", Numero)
            .Where.NUMERO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TblSalidasAjustes.ColumnNames.NUMERO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Reads by primary key, while other listing code filters with a Where clause. Each column is
    ''' copied into its property; ANULADO and VALOR are converted with CBool and CDec, which throw
    ''' if the column is null.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim dtEncabezado As New TblSalidasAjustes
        With dtEncabezado
            .LoadByPrimaryKey(Numero)
            Me.Numero = CStr(.NUMERO)
            Me.Mes = .MES
            Me.Anulado = CBool(.ANULADO)
            Me.Fecha = .FECHA
            Me.Valor = CDec(.VALOR)
            Me.Bodega = .BODEGA
            Me.Espera = .ESPERA
            Me.CuentaCredito = .CUENTACREDITO
            Me.CuentaDebito = .CUENTADEBITO
            Me.FechaCreacion = .FECHACREACION
            Me.ClaveUsuario = .CLAVEUSUARIO
            Me.TrasladoGM = .TRASLADO_PYG
            ' Fills the Decimal field directly, so the PlanProd getter will later return the text
            ' form of that decimal.
            Me._PlanProd = .PLANPRODUCCION
            Me.PuestoTrabajo = .PUESTOTRABAJO
            Me.CodigoProd = .IDORDENP
            Me.Observaciones = .OBSERVACIONES
            Me.NumeroDocumentoEspera = .NUM_DOC_ESPERA
            Me.Zona = .ZONA
            Me.Cliente = .CLIENTE
            Me.Vendedor = .VENDEDOR
        End With
    End Sub

End Class
