' Holds one purchase-return detail line in private fields and moves it to and from
' TBLDETALLESDEVOLUCIONCOMPRAS through a dOOdads entity created in each method. CargarDetalle
' loads the fields from a row, and InsertarDetalle and Modificar write them out, so the fields are
' the state shared between a load and a later save. Ids queued with AgregarDetalleEliminar are
' deleted together by Eliminar. Before removing each row, Eliminar adds the line's Cantidad back
' onto the matching Movimientos purchase total. CargarDetalles returns all lines of one return
' number.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesDevolucionCompras

    ''' <summary>
    ''' Backing fields for the properties below. All of them are refilled by CargarDetalle and
    ''' written by Modificar.
    ''' </summary>
    Private _Id As Integer
    Private _Anulado As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _TarifaIva As Decimal
    Private _NumeroPedido As String
    Private _NumeroEntrada As String
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Ensamblado As Integer


    ''' <summary>
    ''' Pending deletions. Add is called without a key, so duplicate Ids are allowed.
    ''' </summary>
    Private _DetallesEliminados As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Hands out the live collection, not a copy.
    ''' </summary>
    ReadOnly Property DetallesEliminados() As Microsoft.VisualBasic.Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Records the Id only. Rows are removed when Eliminar runs.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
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

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property

    Public Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal Value As Decimal)
            _TarifaIva = Value
        End Set
    End Property

    Public Property NumeroEntrada() As String
        Get
            Return _NumeroEntrada
        End Get
        Set(ByVal Value As String)
            _NumeroEntrada = Value
        End Set
    End Property

    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal Value As Integer)
            _Ensamblado = Value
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
    Public Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal Value As String)
            _NumeroPedido = Value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property
    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds one new row per call from the current fields, including NumeroEntrada. Id is not
    ''' written and nothing is returned, so the caller cannot read the new key from here.
    ''' </summary>
    Public Sub InsertarDetalle()

        Dim objDetallesCompras As _dev_comp2_2000 = New TBLDETALLESDEVOLUCIONCOMPRAS
        With objDetallesCompras
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Numeropedido = _NumeroPedido
            .Numeroentrada = _NumeroEntrada
            .ENSAMBLADO = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .Save()

        End With
    End Sub
    ''' <summary>
    ''' Exact match on Numero, Where parameters joined with "AND", ordered by id ascending. The
    ''' result is a new DataTable from DefaultView.ToTable.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As System.Data.DataTable
        Dim detallesCompras As _dev_comp2_2000 = New TBLDETALLESDEVOLUCIONCOMPRAS
        With detallesCompras
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Replaces every field except the deletion queue with the stored row's values.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim detallesCompras As _dev_comp2_2000 = New TBLDETALLESDEVOLUCIONCOMPRAS
        With detallesCompras
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Descuento = .Descuento
            _TarifaIva = .Tarifaiva
            _NumeroEntrada = .Numeroentrada
            _Ensamblado = .ENSAMBLADO
            _Anulado = .Anulado
            _NumeroPedido = .Numeropedido
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
        End With
    End Sub
    ''' <summary>
    ''' The row is chosen by the argument, not the Id property. All fields are written, so unset
    ''' ones overwrite the row with Nothing or zero; load first with CargarDetalle to change only
    ''' some values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim detallesCompras As _dev_comp2_2000 = New TBLDETALLESDEVOLUCIONCOMPRAS
        With detallesCompras
            .LoadByPrimaryKey(Id)

            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Numeroentrada = _NumeroEntrada
            .ENSAMBLADO = _Ensamblado
            .Anulado = _Anulado
            .Numeropedido = _NumeroPedido
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida

            .Save()

        End With
    End Sub
    Public Sub Eliminar()
        Try
            Dim numDetalle As String
            ' Integer Ids from the queue pass through this String variable and are converted again
            ' for CargarDetalle and LoadByPrimaryKey.
            For Each numDetalle In _DetallesEliminados
                Dim detallesCompras As _dev_comp2_2000 = New TBLDETALLESDEVOLUCIONCOMPRAS
                With detallesCompras

                    Dim Compra As New DevolucionCompras
                    Dim Existencia As New Movimientos
                    ' Loads the queued line into this object's own fields. The Numero, Ccostos,
                    ' Referencia and Cantidad used below come from it, and after the loop the
                    ' properties hold the last line deleted.
                    CargarDetalle(numDetalle)
                    ' The return header supplies Bodega and Mes, which with Ccostos and Referencia
                    ' select the stock record.
                    Compra.CargarEncabezado(Numero)
                    ' Example: stock Compras of 50 and a deleted line with Cantidad 8 gives 58.
                    ' With no matching stock record the row is still deleted, with no adjustment.
                    If Existencia.ValidarExistencia(Compra.Bodega, Compra.Mes, Ccostos, Referencia) Then
                        Existencia.Compras = Existencia.Compras + Cantidad
                        Existencia.Modificar(Compra.Bodega, Compra.Mes, Ccostos, Referencia)
                    End If
                    ' The stock change is saved first; the row is then loaded, marked deleted and
                    ' removed by Save.
                    .LoadByPrimaryKey(numDetalle)
                    .MarkAsDeleted()
                    .save()


                End With
            Next
        Catch ex As Exception
            Dim str As String = ex.ToString
            ' Rethrows the same exception, keeping its original stack trace.
            Throw
        End Try
        ' Runs after the Try block, so the queue is emptied only on the normal path; an exception
        ' leaves it as it was.
        _DetallesEliminados.Clear()
    End Sub

End Class
