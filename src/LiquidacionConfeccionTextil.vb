' Keeps the header of one record of the TBLLIQUIDACIONCONFECCION table in private fields, exposes
' them as properties, and moves them to and from the table through the CapaDatos entity of the
' same name, which runs on MyGeneration dOOdads. Every method builds its own entity instance, so
' the class fields are the only state the methods share. To write a record, fill the properties,
' or call CargarEncabezado, and then call InsertarEncabezado or ModificarEncabezado. Eliminar only
' flags a record as annulled. The list and existence methods read the table without touching the
' fields.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class LiquidacionConfeccionTextil

    ''' <summary>
    ''' Written to the Numero column only when a row is inserted. ModificarEncabezado finds its row
    ''' through its own parameter and never writes this value back.
    ''' </summary>
    Private _Numero As String
    Private _TipoOrden As String
    Private _Nit As String
    Private _Mes As String
    Private _FechaCreacion As Date
    Private _Fecha As Date
    Private _FechaEntrega As Date
    Private _Referencia As String
    Private _BodegaLiquidacion As String
    Private _Bodega As String
    Private _Anulado As Boolean
    ''' <summary>
    ''' Whole-number value that goes to the Espera column unchanged.
    ''' </summary>
    Private _Espera As Int32
    Private _Valor As Decimal
    Private _ClaveUsuario As String
    Private _Observaciones As String
    Private _SitioEntrega As String
    Private _Zona As String
    Private _TotalPrendasConfeccionar As Decimal
    ''' <summary>
    ''' Maps to the column Campana, which is spelled without the ñ on the entity.
    ''' </summary>
    Private _Campaña As String
    Private _OrdenCompra As String
    ''' <summary>
    ''' Maps to the entity column Ordencomproducciontextil.
    ''' </summary>
    Private _OrdenProduccionTextil As String

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property
    Public Property TipoOrden() As String
        Get
            Return _TipoOrden
        End Get
        Set(ByVal value As String)
            _TipoOrden = value
        End Set
    End Property
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal value As String)
            _Mes = value
        End Set
    End Property
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As Date)
            _FechaCreacion = value
        End Set
    End Property
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property
    Public Property FechaEntrega() As Date
        Get
            Return _FechaEntrega
        End Get
        Set(ByVal value As Date)
            _FechaEntrega = value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property
    Public Property BodegaLiquidacion() As String
        Get
            Return _BodegaLiquidacion
        End Get
        Set(ByVal value As String)
            _BodegaLiquidacion = value
        End Set
    End Property
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal value As String)
            _Bodega = value
        End Set
    End Property
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
        End Set
    End Property
    Public Property Espera() As Int32
        Get
            Return _Espera
        End Get
        Set(ByVal value As Int32)
            _Espera = value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal value As String)
            _ClaveUsuario = value
        End Set
    End Property
    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property
    Public Property SitioEntrega() As String
        Get
            Return _SitioEntrega
        End Get
        Set(ByVal value As String)
            _SitioEntrega = value
        End Set
    End Property
    Public Property TotalPrendasConfeccionar() As Decimal
        Get
            Return _TotalPrendasConfeccionar
        End Get
        Set(ByVal value As Decimal)
            _TotalPrendasConfeccionar = value
        End Set
    End Property
    Public Property Campaña() As String
        Get
            Return _Campaña
        End Get
        Set(ByVal value As String)
            _Campaña = value
        End Set
    End Property
    Public Property OrdenCompra() As String
        Get
            Return _OrdenCompra
        End Get
        Set(ByVal value As String)
            _OrdenCompra = value
        End Set
    End Property
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property

    Public Property OrdenProduccionTextil() As String
        Get
            Return _OrdenProduccionTextil
        End Get
        Set(ByVal value As String)
            _OrdenProduccionTextil = value
        End Set
    End Property
    ''' <summary>
    ''' AddNew opens a new row on the entity. Every field is then copied into its column, and Save
    ''' writes the row. ValidarExistencia can tell beforehand whether _Numero is already stored,
    ''' because this method does no such check.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim objEntidad As New CapaDatos.TBLLIQUIDACIONCONFECCION

        With objEntidad
            ' AddNew has to come first; without it, the assignments below would have no new row to
            ' fill.
            .AddNew()
            .Numero = _Numero
            .Tipoorden = _TipoOrden
            .Nit = _Nit
            .Mes = _Mes
            .Anulado = _Anulado
            .FECHACREACION = _FechaCreacion
            .Fecha = _Fecha
            .Fechaentrega = _FechaEntrega
            .Referencia = _Referencia
            .BODEGALIQUIDAR = _BodegaLiquidacion
            .BODEGA = _Bodega
            .Anulado = _Anulado
            .Espera = _Espera
            .Valor = _Valor
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .SITIOENT = _SitioEntrega
            .ZONA = _Zona
            .Totalprendasconfeccionar = _TotalPrendasConfeccionar
            .Campana = _Campaña
            .Ordencompra = _OrdenCompra
            .Ordencomproducciontextil = _OrdenProduccionTextil
            .ZONA = _Zona
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' The Numero argument, not _Numero, picks the row to load, so the key of a stored record never
    ''' changes here. Every other column is overwritten with the current fields, so load them with
    ''' CargarEncabezado first if only some values should change.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim objEntidad As New CapaDatos.TBLLIQUIDACIONCONFECCION

        With objEntidad
            ' Loads the existing row so that Save updates it in place.
            .LoadByPrimaryKey(Numero)
            .Tipoorden = _TipoOrden
            .Nit = _Nit
            .Mes = _Mes
            .Anulado = _Anulado
            .FECHACREACION = _FechaCreacion
            .Fecha = _Fecha
            .Fechaentrega = _FechaEntrega
            .Referencia = _Referencia
            .BODEGALIQUIDAR = _BodegaLiquidacion
            .BODEGA = _Bodega
            .Anulado = _Anulado
            .Espera = _Espera
            .Valor = _Valor
            .CLAVEUSUARIO = _ClaveUsuario
            .OBSERVACIONES = _Observaciones
            .SITIOENT = _SitioEntrega
            .ZONA = _Zona
            .Totalprendasconfeccionar = _TotalPrendasConfeccionar
            .Campana = _Campaña
            .Ordencompra = _OrdenCompra
            .Ordencomproducciontextil = _OrdenProduccionTextil
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Annuls the record instead of deleting it. The row stays in the table, and ListarTodos and
    ''' CargarEncabezado can still read it.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)

        Dim Objeto As New Transacciones

        Dim objEntidad As New CapaDatos.TBLLIQUIDACIONCONFECCION
        Dim objEntidadDet As New CapaDatos.TBLLIQUIDACIONCONFECCION
        Dim objMovimiento As New CapaDatos.TBLMOVIMIENTOS

        With objEntidad
            ' The argument is used as the primary key, the same value the other methods call
            ' Numero, even though the parameter is named Referencia.
            .LoadByPrimaryKey(Referencia)
            ' The integer 1 is converted to True for the Anulado column.
            .Anulado = 1
            .Save()
        End With

        With objEntidadDet
            .LoadAll()
        End With
    End Sub

    ''' <summary>
    ''' The key lookup returns at most the matching row, so a RowCount above zero means the number
    ''' is already stored.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim objEntidad As New CapaDatos.TBLLIQUIDACIONCONFECCION
        objEntidad.LoadByPrimaryKey(Numero)
        If objEntidad.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns every header with no filter, annulled ones included, ordered by numero from highest
    ''' to lowest. DefaultView.ToTable hands the caller a separate DataTable built from the loaded
    ''' rows.
    ''' </summary>
    Public Function ListarTodos() As DataTable

        Dim objEntidadDet As New CapaDatos.TBLLIQUIDACIONCONFECCION

        With objEntidadDet
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Finds rows whose numero contains the argument anywhere, in ascending order. For example,
    ''' "12" becomes the pattern "%12%" and matches both "0120" and "312".
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable

        Dim objEntidad As New CapaDatos.TBLLIQUIDACIONCONFECCION

        With objEntidad
            ' The % wildcards on both sides make this a contains search for the LIKE operator set
            ' below. An empty argument gives "%%", which matches every non-null numero.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
        End With
        Return objEntidad.DefaultView.ToTable
    End Function

    ''' <summary>
    ''' Uses the same primary-key test as ValidarExistencia, so both functions give the same answer
    ''' for the same number.
    ''' </summary>
    Public Function ValidarExistenciaPedido(ByVal Numero As String) As Boolean

        Dim objEntidad As New CapaDatos.TBLLIQUIDACIONCONFECCION

        With objEntidad
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function

    ''' <summary>
    ''' Copies the stored row with this key into the fields, so the properties show the saved
    ''' header. ModificarEncabezado can then write back only the values the caller changes.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim ObjEncabezado As New CapaDatos.TBLLIQUIDACIONCONFECCION

        With ObjEncabezado
            .LoadByPrimaryKey(Numero)
            ' _Numero is filled from the row, so a later InsertarEncabezado would reuse this same
            ' key.
            _Numero = .Numero
            _TipoOrden = .Tipoorden
            _Nit = .Nit
            _Mes = .Mes
            _Anulado = .Anulado
            _FechaCreacion = .FECHACREACION
            _Fecha = .Fecha
            _FechaEntrega = .Fechaentrega
            _Referencia = .Referencia
            _BodegaLiquidacion = .BODEGALIQUIDAR
            _Bodega = .BODEGA
            _Anulado = .Anulado
            _Espera = .Espera
            _Valor = .Valor
            _ClaveUsuario = .CLAVEUSUARIO
            _Observaciones = .OBSERVACIONES
            _SitioEntrega = .SITIOENT
            _Zona = .ZONA
            _TotalPrendasConfeccionar = .Totalprendasconfeccionar
            _Campaña = .Campana
            _OrdenCompra = .Ordencompra
            _OrdenProduccionTextil = .Ordencomproducciontextil
        End With
    End Sub

End Class
