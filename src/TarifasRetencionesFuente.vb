' Represents one withholding-tax rate record. Its values live in private fields behind properties,
' and the methods move them to and from TBLRETENCIONES rows. Insertar and Modificar read whatever
' the fields hold at call time, so callers set the properties first. CargarTarifaRetencionFuente
' works the other way and fills the fields from the stored row for a code. Eliminar and
' ValidarExistencia look a row up by primary key, and both listing methods return new DataTables
' sorted by the retencion column. Option Strict Off lets the String-typed AnticipoIva and
' RetencionIva properties exchange values with their Decimal fields by implicit conversion.
Option Strict Off
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class TarifasRetencionesFuente
    ''' <summary>
    ''' Insertar writes this to the Retencion column. Modificar, Eliminar and ValidarExistencia take
    ''' the key as a parameter instead of reading this field.
    ''' </summary>
    Private _Codigo As String
    Private _Porcentaje As Decimal
    Private _Base As Decimal
    Private _CuentaCompras As String
    Private _DetalleCompras As String
    Private _CuentaVentas As String
    Private _DetalleVentas As String
    Private _AnticipoIva As Decimal
    Private _RetencionIva As Decimal
    Private _CuentaAutoRetencionIva As String
    Private _CuentaAutoRetencionReteFuente As String
    Private _ConceptoAutoRetencion As String
    Private _CuentaAnticipoIva As String


    Private _CuentaComprasSimplificado As String
    Private _CuentaAutoReteIvaSimplificado As String

    Property Codigo() As String
        Get
            Return (_Codigo)
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Property Porcentaje() As Decimal
        Get
            Return (_Porcentaje)
        End Get
        Set(ByVal Value As Decimal)
            _Porcentaje = Value
        End Set
    End Property

    Property Base() As Decimal
        Get
            Return (_Base)
        End Get
        Set(ByVal Value As Decimal)
            _Base = Value
        End Set
    End Property

    Property CuentaCompras() As String
        Get
            Return (_CuentaCompras)
        End Get
        Set(ByVal Value As String)
            _CuentaCompras = Value
        End Set
    End Property

    Property DetalleCompras() As String
        Get
            Return (_DetalleCompras)
        End Get
        Set(ByVal Value As String)
            _DetalleCompras = Value
        End Set
    End Property

    Property CuentaVentas() As String
        Get
            Return (_CuentaVentas)
        End Get
        Set(ByVal Value As String)
            _CuentaVentas = Value
        End Set
    End Property

    Property DetalleVentas() As String
        Get
            Return (_DetalleVentas)
        End Get
        Set(ByVal Value As String)
            _DetalleVentas = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is typed String but the field is Decimal. On set, the text is converted to
    ''' Decimal under the current culture, and non-numeric text raises an InvalidCastException. On
    ''' get, the Decimal is turned back into text.
    ''' </summary>
    Property AnticipoIva() As String
        Get
            Return (_AnticipoIva)
        End Get
        Set(ByVal Value As String)
            _AnticipoIva = Value
        End Set
    End Property

    ''' <summary>
    ''' This follows the same String-to-Decimal conversion rules as AnticipoIva.
    ''' </summary>
    Property RetencionIva() As String
        Get
            Return (_RetencionIva)
        End Get
        Set(ByVal Value As String)
            _RetencionIva = Value
        End Set
    End Property

    Property ConceptoAutoRetencion() As String
        Get
            Return (_ConceptoAutoRetencion)
        End Get
        Set(ByVal Value As String)
            _ConceptoAutoRetencion = Value
        End Set
    End Property

    Property CuentaAutoRetencionReteFuente() As String
        Get
            Return (_CuentaAutoRetencionReteFuente)
        End Get
        Set(ByVal Value As String)
            _CuentaAutoRetencionReteFuente = Value
        End Set
    End Property

    Property CuentaAutoRetencionIva() As String
        Get
            Return (_CuentaAutoRetencionIva)
        End Get
        Set(ByVal Value As String)
            _CuentaAutoRetencionIva = Value
        End Set
    End Property

    Property CuentaComprasSimplificado() As String
        Get
            Return (_CuentaComprasSimplificado)
        End Get
        Set(ByVal Value As String)
            _CuentaComprasSimplificado = Value
        End Set
    End Property

    Property CuentaAutoReteIvaSimplificado() As String
        Get
            Return (_CuentaAutoReteIvaSimplificado)
        End Get
        Set(ByVal Value As String)
            _CuentaAutoReteIvaSimplificado = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row and saves it at once. Only the columns assigned below are written, so the
    ''' auto-withholding VAT account, the concept and the simplified-regime accounts held by this
    ''' object are not stored by this method. ValidarExistencia can be called first to check whether
    ''' the code is already taken.
    ''' </summary>
    Sub Insertar()
        Dim miRetencion As New TBLRETENCIONES
        With miRetencion
            .AddNew()
            .Retencion = _Codigo
            .Porcentaje = _Porcentaje
            .Base = _Base
            .Cuentacompras = _CuentaCompras
            .Detallecompras = _DetalleCompras
            .Cuentaventas = _CuentaVentas
            .Detalleventas = _DetalleVentas
            .Anticipoiva = _AnticipoIva
            .Retencioniva = _RetencionIva
            .Cuenta_autoreteFuente_Autorete = _CuentaAutoRetencionReteFuente
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose primary key equals Codigo and overwrites the same columns Insertar
    ''' writes, except the code. The _Codigo field is not used here, so the key cannot be changed
    ''' through this method.
    ''' </summary>
    Sub Modificar(ByVal Codigo As String)
        Dim miRetencion As New TBLRETENCIONES
        With miRetencion
            .LoadByPrimaryKey(Codigo)
            .Porcentaje = _Porcentaje
            .Base = _Base
            .Cuentacompras = _CuentaCompras
            .Detallecompras = _DetalleCompras
            .Cuentaventas = _CuentaVentas
            .Detalleventas = _DetalleVentas
            .Anticipoiva = _AnticipoIva
            .Retencioniva = _RetencionIva
            .Cuenta_autoreteFuente_Autorete = _CuentaAutoRetencionReteFuente
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletion takes two steps: MarkAsDeleted only flags the loaded row, and Save sends the delete
    ''' to the database.
    ''' </summary>
    Sub Eliminar(ByVal Codigo As String)
        Dim miRetencion As New TBLRETENCIONES
        With miRetencion
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim miRetencion As New TBLRETENCIONES
        With miRetencion
            .LoadByPrimaryKey(Codigo)
            ' RowCount is the number of rows loaded. A primary-key lookup returns at most one row,
            ' so any positive count means the code exists.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Function ListarTodos() As DataTable
        Dim miTercero As New TBLRETENCIONES
        With miTercero
            ' No Where values are set, so Load returns every row, ordered by code ascending. "AND"
            ' is only the conjunction that would join Where conditions.
            .Query.AddOrderBy("retencion", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' ToTable copies the view's rows into a new DataTable, so the result does not share
            ' storage with the business object.
            Return .DefaultView.ToTable
        End With
    End Function

    Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim miTercero As New TBLRETENCIONES
        With miTercero
            ' Wrapping the text in % makes this a contains search: "01" matches "01", "101" and
            ' "A01X". An empty string becomes "%%", which matches every non-null code.
            .Where.Retencion.Value = String.Format("%{0}%", Codigo)
            .Where.Retencion.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("retencion", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Filters by exact code through a Where condition rather than LoadByPrimaryKey. It then copies
    ''' the current row's columns into the fields, so the properties show the stored record. Fields
    ''' not assigned here, such as the auto-withholding VAT account and the concept, keep whatever
    ''' value they held before.
    ''' </summary>
    Sub CargarTarifaRetencionFuente(ByVal Codigo As String)
        Dim miTarifaRetencionFuente As New TBLRETENCIONES
        With miTarifaRetencionFuente
            .Where.Retencion.Value = Codigo
            .Where.Retencion.Operator = WhereParameter.Operand.Equal
            .Query.Load("AND")
            _Codigo = .Retencion
            _Base = .Base
            _Porcentaje = .Porcentaje
            _CuentaCompras = .Cuentacompras
            _DetalleCompras = .Detallecompras
            _CuentaVentas = .Cuentaventas
            _DetalleVentas = .Detalleventas
            _AnticipoIva = .Anticipoiva
            _RetencionIva = .Retencioniva

            _CuentaAutoRetencionReteFuente = .Cuenta_autoreteFuente_Autorete
            _CuentaAutoReteIvaSimplificado = .Cuenta_autoreteIVA_SIMPLIFI
            _CuentaComprasSimplificado = .Cuenta_compras_SIMPLIFI
            _CuentaAutoReteIvaSimplificado = .Cuenta_autoreteIVA_SIMPLIFI
        End With
    End Sub

End Class
