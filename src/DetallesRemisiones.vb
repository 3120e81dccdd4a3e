' Keeps one detail line of a remision in memory and moves it to and from TBLDETALLESREMISIONES
' through a CapaDatos data object. Callers either set the properties and call InsertarDetalle or
' Modificar, or fill the properties from a stored row with CargarDetalle. CargarDetallesPorBD runs
' the same list query against one company's own database. Ids queued with AgregarDetalleEliminar
' are consumed together by Eliminar inside one Transacciones scope. For each id, Eliminar writes a
' HistorialMovimientos entry, lowers the Ventas figure in Movimientos and deletes the row, then
' empties the queue.
Imports System.Configuration

Public Class DetallesRemisiones
    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _TarifaIva As Decimal
    Private _NumeroRemision As String
    Private _Ensamblado As Integer
    Private _Anulado As Integer
    Private _NumeroPedido As String
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Serie As String
    Private _Dolares As Decimal
    Private _CodigoProd As String
    Private _PlanProd As String
    Private _DescripcionDos As String

    ''' <summary>
    ''' Ids waiting for Eliminar. Collection is 1-based and gets no keys here, so the same id can be
    ''' queued twice.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only queues the id. Nothing is deleted until Eliminar runs.
    ''' </summary>
    Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property

    Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property

    Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property

    Property NumeroRemision() As String
        Get
            Return _NumeroRemision
        End Get
        Set(ByVal value As String)
            _NumeroRemision = value
        End Set
    End Property

    Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property

    Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property

    Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal value As String)
            _NumeroPedido = value
        End Set
    End Property

    Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property

    Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal value As String)
            _UnidadMedida = value
        End Set
    End Property

    Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property

    Property Dolares() As Decimal
        Get
            Return _Dolares
        End Get
        Set(ByVal value As Decimal)
            _Dolares = value
        End Set
    End Property

    Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal value As String)
            _CodigoProd = value
        End Set
    End Property

    Property PlanProd() As String
        Get
            Return _PlanProd
        End Get
        Set(ByVal value As String)
            _PlanProd = value
        End Set
    End Property

    Property DescripcionDos() As String
        Get
            Return _DescripcionDos
        End Get
        Set(ByVal value As String)
            _DescripcionDos = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row from the current fields, saves it and returns the Id the save assigned; that
    ''' value is not stored back into the Id property. NumeroRemision, Dolares, CodigoProd, PlanProd
    ''' and DescripcionDos are not written.
    ''' </summary>
    Public Function InsertarDetalle() As Integer
        Dim _Detalle As New CapaDatos.TBLDETALLESREMISIONES
        With _Detalle
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Ensamblado = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .SERIE = _Serie
            .Save()
            Return .Id
        End With
    End Function

    ''' <summary>
    ''' Returns every detail whose Numero equals the argument, ordered by id ascending. Load("AND")
    ''' joins the where parameters with AND, and DefaultView.ToTable returns a new DataTable apart
    ''' from the data object.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim _Detalle As New CapaDatos.TBLDETALLESREMISIONES
        With _Detalle
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function


    ''' <summary>
    ''' CargarEmpresa supplies the company code and login, which build the connection string before
    ''' the query runs.
    ''' </summary>
    Public Function CargarDetallesPorBD(ByVal Numero As String, ByVal CodigoEmpresa As String) As DataTable

        Dim _BaseDatos As New Empresas
        _BaseDatos.CargarEmpresa(CodigoEmpresa)

        Dim _Detalle As New CapaDatos.TBLDETALLESREMISIONES
        With _Detalle

            ' The database name is GM followed by the company code, so code 05 opens GM05 on the
            ' server named in the Servidor app setting. A missing setting makes ToString throw
            ' NullReferenceException. The connection string must be set before Load, which uses
            ' it.
            .ConnectionString = "Data Source=" + ConfigurationManager.AppSettings("Servidor").ToString + "; Database=GM" + _BaseDatos.Codigo + "; User Id=" + _BaseDatos.Loginbd + "; password=" + _BaseDatos.Passwordbd + ";"

            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Fills the fields from the row with this primary key, the reverse of Modificar. The five
    ''' fields InsertarDetalle skips are left unchanged.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim _Detalle As New CapaDatos.TBLDETALLESREMISIONES
        With _Detalle
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Descuento = .Descuento
            _TarifaIva = .Tarifaiva
            _Ensamblado = .Ensamblado
            _Anulado = .Anulado
            _NumeroPedido = .Numeropedido
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
            _Serie = .SERIE
        End With
    End Sub

    ''' <summary>
    ''' Updates the row found by the Id argument, not by the Id property, overwriting each persisted
    ''' column with the current field values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim _Detalle As New CapaDatos.TBLDETALLESREMISIONES
        With _Detalle
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Ensamblado = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .SERIE = _Serie
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Any exception cancels the transaction and is rethrown. The Clear at the end is then skipped,
    ''' so the queue keeps all its ids for a retry.
    ''' </summary>
    Public Sub Eliminar(ByVal Usuario As String)
        Dim Id As String
        Dim _Transaccion As New Transacciones
        Dim _Remision As New CapaDatos.TBLREMISIONES
        Dim _Movimiento As New CapaDatos.TBLMOVIMIENTOS
        Dim _NegocioMovimiento As New Movimientos
        _Transaccion.Iniciar()
        Try
        ' Ids were queued as Integer and are converted to String by the loop variable.
        For Each Id In _DetallesEliminados
            Dim _NegocioMovimientoModifica As New Movimientos
            Dim _Insertar As New HistorialMovimientos
            Dim _Detalle As New CapaDatos.TBLDETALLESREMISIONES
            With _Detalle
                .Where.Id.Value = Id
                .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load("AND")
            End With

            ' The header is found by the detail's Numero and gives Bodega and Mes for the stock
            ' lookups below. _Remision is reused on each pass.
            _Remision.LoadByPrimaryKey(_Detalle.Numero)

            With _Insertar
                .Usuario = Usuario
                .Numero = _Remision.Numero
                .Fecha = Date.Now
                .Modulo = "3"
                .Proceso = "3"
                .Referencia = _Detalle.Referencia
                .Bodega = _Remision.Bodega

                ' The starting balance comes from the kardex only when a Movimientos row exists
                ' for this Bodega, Mes, Ccostos and Referencia; otherwise it is 0.
                If _NegocioMovimientoModifica.ValidarExistencia(_Remision.Bodega, _Remision.Mes, _Detalle.Ccostos, _Detalle.Referencia) Then
                    .SaldoInicial = _NegocioMovimientoModifica.CargarKardexSaldosPorBodegaB(_Remision.Mes, _Detalle.Referencia, _Remision.Bodega)
                Else
                    .SaldoInicial = 0
                End If

                ' The removed quantity goes back into stock. With SaldoInicial 10 and Cantidad 4,
                ' Suma is 4, Resta is 0 and SaldoFinal is 14.
                .Suma = _Detalle.Cantidad
                .Resta = 0
                .SaldoFinal = .SaldoInicial + _Detalle.Cantidad
                .Insertar()
            End With

            ' _NegocioMovimiento is one instance shared by all passes. The subtraction uses the
            ' Ventas value it holds after ValidarExistencia, and Modificar then writes it back for
            ' the same four keys.
            If _NegocioMovimiento.ValidarExistencia(_Remision.Bodega, _Remision.Mes, _Detalle.Ccostos, _Detalle.Referencia) Then
                _NegocioMovimiento.Ventas = _NegocioMovimiento.Ventas - _Detalle.Cantidad
                _NegocioMovimiento.Modificar(_Remision.Bodega, _Remision.Mes, _Detalle.Ccostos, _Detalle.Referencia)
            End If

            ' A separate data object loads the row again for deletion, so _Detalle keeps the
            ' values read above. Save after MarkAsDeleted issues the delete.
            Dim _EliminarDetalle As New CapaDatos.TBLDETALLESREMISIONES
            With _EliminarDetalle
                .Where.Id.Value = Id
                .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load("AND")
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Reached only when every queued id succeeded.
        _Transaccion.Confirmar()
        Catch ex As Exception
            _Transaccion.Cancelar()
            Throw
        End Try
        _DetallesEliminados.Clear()
    End Sub
End Class
