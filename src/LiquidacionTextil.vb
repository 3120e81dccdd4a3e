' Holds one textile liquidation header in memory and moves it to and from the TBLLIQUIDACION table
' through the data-layer entity class. To add a row, callers fill the properties and call
' InsertarEncabezado. To edit one, callers call CargarEncabezado to copy an existing row into the
' fields, change the properties, and then call ModificarEncabezado with the same number to write
' them back. The instance fields are the only shared state: every write method reads them, and
' CargarEncabezado overwrites them. The other functions query the table by key, by production
' order or by partial number, and return a Boolean or a detached DataTable.
Imports System.Data.SqlClient
Imports CapaDatos

Public Class LiquidacionTextil

    ''' <summary>
    ''' Each private field backs one public property and mirrors one column of the liquidation row.
    ''' Field and column names differ in places (for example _BodegaLiquidacion maps to
    ''' BODEGALIQUIDAR, _SitioEntrega to SITIOENT and _Campaña to Campana), so check the mapping in
    ''' all three copy methods when adding or renaming a column.
    ''' </summary>
    Private _Numero As String
    Private _TipoOrden As String
    Private _Nit As String
    Private _Mes As String
    ''' <summary>
    ''' Date fields hold DateTime.MinValue when never set, and the write methods pass on whatever
    ''' value they hold.
    ''' </summary>
    Private _FechaCreacion As DateTime
    Private _Fecha As DateTime
    Private _FechaEntrega As DateTime
    Private _Referencia As String
    Private _BodegaLiquidacion As String
    Private _Bodega As String
    Private _Anulado As Boolean
    Private _Espera As Integer
    Private _Valor As Decimal
    Private _ClaveUsuario As String
    Private _Observaciones As String
    Private _SitioEntrega As String
    Private _Zona As String
    Private _ConsumoLiquidar As Decimal
    Private _TotalPrendasConfeccionar As Decimal
    Private _TotalTelaLiquidada As Decimal
    Private _Campaña As String
    Private _OrdenCompra As String
    Private _OrdenProduccionTextil As String
    ''' <summary>
    ''' Six numbered slots, each pairing a code with its consumption. The insert, update and load
    ''' methods each handle all twelve fields, so a new slot needs changes in InsertarEncabezado,
    ''' ModificarEncabezado and CargarEncabezado alike.
    ''' </summary>
    Private _T1Codigo As String
    Private _T1Consumo As Decimal
    Private _T2Codigo As String
    Private _T2Consumo As Decimal
    Private _T3Codigo As String
    Private _T3Consumo As Decimal
    Private _T4Codigo As String
    Private _T4Consumo As Decimal
    Private _T5Codigo As String
    Private _T5Consumo As Decimal
    Private _T6Codigo As String
    Private _T6Consumo As Decimal

    ''' <summary>
    ''' The properties expose the fields one-to-one with no validation. Values reach the database
    ''' only when InsertarEncabezado or ModificarEncabezado runs.
    ''' </summary>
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

    Public Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As DateTime)
            _FechaCreacion = value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal value As DateTime)
            _Fecha = value
        End Set
    End Property

    Public Property FechaEntrega() As DateTime
        Get
            Return _FechaEntrega
        End Get
        Set(ByVal value As DateTime)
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

    Public Property Espera() As Integer
        Get
            Return _Espera
        End Get
        Set(ByVal value As Integer)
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

    Public Property ConsumoLiquidar() As Decimal
        Get
            Return _ConsumoLiquidar
        End Get
        Set(ByVal value As Decimal)
            _ConsumoLiquidar = value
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
    Public Property TotalTelaLiquidada() As Decimal
        Get
            Return _TotalTelaLiquidada
        End Get
        Set(ByVal value As Decimal)
            _TotalTelaLiquidada = value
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

    Public Property T1Codigo() As String
        Get
            Return _T1Codigo
        End Get
        Set(ByVal value As String)
            _T1Codigo = value
        End Set
    End Property
    Public Property T1Consumo() As Decimal
        Get
            Return _T1Consumo
        End Get
        Set(ByVal value As Decimal)
            _T1Consumo = value
        End Set
    End Property
    Public Property T2Codigo() As String
        Get
            Return _T2Codigo
        End Get
        Set(ByVal value As String)
            _T2Codigo = value
        End Set
    End Property


    Public Property T2Consumo() As Decimal
        Get
            Return _T2Consumo
        End Get
        Set(ByVal value As Decimal)
            _T2Consumo = value
        End Set
    End Property
    Public Property T3Codigo() As String
        Get
            Return _T3Codigo
        End Get
        Set(ByVal value As String)
            _T3Codigo = value
        End Set
    End Property


    Public Property T3Consumo() As Decimal
        Get
            Return _T3Consumo
        End Get
        Set(ByVal value As Decimal)
            _T3Consumo = value
        End Set
    End Property
    Public Property T4Codigo() As String
        Get
            Return _T4Codigo
        End Get
        Set(ByVal value As String)
            _T4Codigo = value
        End Set
    End Property


    Public Property T4Consumo() As Decimal
        Get
            Return _T4Consumo
        End Get
        Set(ByVal value As Decimal)
            _T4Consumo = value
        End Set
    End Property
    Public Property T5Codigo() As String
        Get
            Return _T5Codigo
        End Get
        Set(ByVal value As String)
            _T5Codigo = value
        End Set
    End Property


    Public Property T5Consumo() As Decimal
        Get
            Return _T5Consumo
        End Get
        Set(ByVal value As Decimal)
            _T5Consumo = value
        End Set
    End Property
    Public Property T6Codigo() As String
        Get
            Return _T6Codigo
        End Get
        Set(ByVal value As String)
            _T6Codigo = value
        End Set
    End Property


    Public Property T6Consumo() As Decimal
        Get
            Return _T6Consumo
        End Get
        Set(ByVal value As Decimal)
            _T6Consumo = value
        End Set
    End Property


    ''' <summary>
    ''' Creates a new row from the current fields, including _Numero exactly as the caller supplied
    ''' it, and saves it in one call. Nothing here checks whether that number already exists;
    ''' ValidarExistencia can be called first for that.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

            ' AddNew comes first so that the column assignments below fill the newly added row.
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
            .Consumoliquidar = _ConsumoLiquidar
            .Totalprendasconfeccionar = _TotalPrendasConfeccionar
            .Totaltelaliquidada = _TotalTelaLiquidada
            .Campana = _Campaña
            .Ordencompra = _OrdenCompra
            .Ordencomproducciontextil = _OrdenProduccionTextil
            .ZONA = _Zona
            .T1codigo = _T1Codigo
            .T1consumo = _T1Consumo
            .T2codigo = _T2Codigo
            .T2consumo = _T2Consumo
            .T3codigo = _T3Codigo
            .T3consumo = _T3Consumo
            .T4codigo = _T4Codigo
            .T4consumo = _T4Consumo
            .T5codigo = _T5Codigo
            .T5consumo = _T5Consumo
            .T6codigo = _T6Codigo
            .T6consumo = _T6Consumo

            ' Save sends the pending insert to the database. Before it, the row exists only in the
            ' in-memory entity, which is discarded when the method returns.
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Finds the row by the Numero argument and overwrites every column except the number itself,
    ''' so the stored key stays the argument even if _Numero differs. The usual order is
    ''' CargarEncabezado(n), change properties, ModificarEncabezado(n). Without the load step,
    ''' untouched fields are written as they are, for example 0 for a Decimal or DateTime.MinValue
    ''' for a date.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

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
            .Consumoliquidar = _ConsumoLiquidar
            .Totalprendasconfeccionar = _TotalPrendasConfeccionar
            .Totaltelaliquidada = _TotalTelaLiquidada
            .Campana = _Campaña
            .Ordencompra = _OrdenCompra
            .Ordencomproducciontextil = _OrdenProduccionTextil
            .T1codigo = _T1Codigo
            .T1consumo = _T1Consumo
            .T2codigo = _T2Codigo
            .T2consumo = _T2Consumo
            .T3codigo = _T3Codigo
            .T3consumo = _T3Consumo
            .T4codigo = _T4Codigo
            .T4consumo = _T4Consumo
            .T5codigo = _T5Codigo
            .T5consumo = _T5Consumo
            .T6codigo = _T6Codigo
            .T6consumo = _T6Consumo


            ' Only this Save persists the changes; the assignments above alter the loaded entity
            ' in memory.
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' Annuls rather than deletes. The row found by the argument, used as the primary key just as
    ''' Numero is elsewhere, is kept and has its Anulado flag set and saved. ListarTodos and
    ''' ListarPorNumero still return annulled rows, because neither filters on Anulado.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)


        Dim Transacciones As New Transacciones
        'Tablas
        Dim Tbl As New TBLLIQUIDACION
        Dim TBLLIQUIDACION_2 As New TBLLIQUIDACION
        Dim TBLLIQUIDACION_DET As New TBLMOVIMIENTOS

        With Tbl
            .LoadByPrimaryKey(Referencia)
            .Anulado = 1
            .Save()

            TBLLIQUIDACION_2.LoadAll()


        End With


    End Sub

    ''' <summary>
    ''' Returns True when a row has the given primary key. When LoadByPrimaryKey finds nothing,
    ''' RowCount is 0 and the result is False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        TBLLIQUIDACION.LoadByPrimaryKey(Numero)

        If TBLLIQUIDACION.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Loads every liquidation sorted by the Numero column in descending order. It returns a copy
    ''' of the view as a new DataTable, so callers can bind or alter the result without touching the
    ''' entity.
    ''' </summary>
    Public Function ListarTodos() As DataTable

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

            .Query.AddOrderBy(CapaDatos.TBLLIQUIDACION.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.DESC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    ''' <summary>
    ''' Returns True when at least one liquidation has Ordencomproducciontextil exactly equal to
    ''' Numero. The sort does not change the answer, which rests only on RowCount.
    ''' </summary>
    Public Function ValidarExistenciaOrdenConfeccion(ByVal Numero As String) As Boolean

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

            ' The Where value and operator must be set before Query.Load, which builds the SELECT
            ' from them.
            .Where.Ordencomproducciontextil.Value = Numero
            .Where.Ordencomproducciontextil.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.TBLLIQUIDACION.ColumnNames.Ordencomproducciontextil, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()


            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With

    End Function

    ''' <summary>
    ''' Partial search on the liquidation number, returned as a detached copy in ascending order.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

            ' Wraps the text in % wildcards for a LIKE match, so "12" matches stored numbers such
            ' as "12", "120" and "A512". A % or _ inside the argument also acts as a wildcard.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLLIQUIDACION.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Same lookup as ValidarExistencia: the argument is treated as the liquidation primary key,
    ''' not matched against any other order column.
    ''' </summary>
    Public Function ValidarExistenciaPedido(ByVal Numero As String) As Boolean

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

            .LoadByPrimaryKey(Numero)

            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With
    End Function

    ''' <summary>
    ''' Copies every column of the row with this primary key into the fields, replacing anything set
    ''' earlier, so the properties then reflect the stored liquidation. Calling ValidarExistencia
    ''' first confirms the row is there before its columns are read.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)

        Dim TBLLIQUIDACION As New TBLLIQUIDACION()

        With TBLLIQUIDACION

            .LoadByPrimaryKey(Numero)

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
            _ConsumoLiquidar = .Consumoliquidar
            _TotalPrendasConfeccionar = .Totalprendasconfeccionar
            _TotalTelaLiquidada = .Totaltelaliquidada
            _Campaña = .Campana
            _OrdenCompra = .Ordencompra
            _OrdenProduccionTextil = .Ordencomproducciontextil
            _T1Codigo = .T1codigo
            _T1Consumo = .T1consumo
            _T2Codigo = .T2codigo
            _T2Consumo = .T2consumo
            _T3Codigo = .T3codigo
            _T3Consumo = .T3consumo
            _T4Codigo = .T4codigo
            _T4Consumo = .T4consumo
            _T5Codigo = .T5codigo
            _T5Consumo = .T5consumo
            _T6Codigo = .T6codigo
            _T6Consumo = .T6consumo

        End With

    End Sub

End Class
