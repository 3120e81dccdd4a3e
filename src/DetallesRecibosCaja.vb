' Holds one receipt detail row in private fields and moves it to and from the
' TBLDETALLESRECIBOSCAJA table through a dOOdads entity created fresh in each method. Callers set
' the properties and then call InsertarDetalle or Modificar, or call CargarDetalle to pull a
' stored row into the fields; CargarDetalles and CargarDetallesFactura return whole lists as
' tables. Deletion is deferred: ids are queued with AgregarDetalleEliminar and removed only when
' Eliminar runs, which for some lines first lowers the Creditos total of a CuentasxCobrar header.
Imports System.Web
Public Class DetallesRecibosCaja
    Private _Id As Integer
    Private _Numero As String
    Private _Factura As String
    Private _Valor As Decimal
    Private _CuentaContable As String
    Private _Naturaleza As Integer
    Private _Anulado As Integer
    Private _Descripcion As String
    Private _UnidadMedida As String
    ''' <summary>
    ''' Queue of detail ids waiting for deletion; entries stay here across calls until Eliminar
    ''' clears them.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ''' <summary>
    ''' Hands out the queue object itself, so callers can read or change the pending deletions
    ''' directly.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only records the id; no database row changes until Eliminar runs.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal value As String)
            _Factura = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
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

    Public Property Naturaleza() As Integer
        Get
            Return _Naturaleza
        End Get
        Set(ByVal value As Integer)
            _Naturaleza = value
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal value As String)
            _CuentaContable = value
        End Set
    End Property

    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property

    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal value As String)
            _UnidadMedida = value
        End Set
    End Property
    ''' <summary>
    ''' Writes the current field values as a new row and returns the Id the entity holds after Save;
    ''' Anulado is written as 0 whatever the field holds, and this object's _Id field is left as it
    ''' was.
    ''' </summary>
    Public Function InsertarDetalle() As Integer
        Dim objRecibos As New CapaDatos.TBLDETALLESRECIBOSCAJA
        With objRecibos
            .AddNew()
            .Numero = _Numero
            .Factura = _Factura
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .UNIDADMEDIDA = _UnidadMedida
            .Save()

            Return .Id
        End With
    End Function

    ''' <summary>
    ''' Returns every detail whose Numero equals the argument, sorted by id ascending.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim objrecibos As New CapaDatos.TBLDETALLESRECIBOSCAJA
        With objrecibos
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Same query as CargarDetalles but matched on the Factura column; the parameter named Numero
    ''' carries the invoice value to compare.
    ''' </summary>
    Public Function CargarDetallesFactura(ByVal Numero As String) As DataTable
        Dim objrecibos As New CapaDatos.TBLDETALLESRECIBOSCAJA
        With objrecibos
            .Where.Factura.Value = Numero
            .Where.Factura.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies one row, found by primary key, into every field of this instance, replacing whatever
    ''' they held before.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim objRecibos As New CapaDatos.TBLDETALLESRECIBOSCAJA
        With objRecibos
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Factura = .Factura
            _Valor = .Valor
            _Descripcion = .Descripcion
            _CuentaContable = .Cuentacontable
            _Naturaleza = .Naturaleza
            _Anulado = .Anulado
            _Descripcion = .Descripcion
            _UnidadMedida = .UNIDADMEDIDA
        End With
    End Sub

    ''' <summary>
    ''' Looks up the row by the Id argument, not by the _Id field, and overwrites it with the
    ''' current fields; Anulado is again stored as 0.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim objRecibos As New CapaDatos.TBLDETALLESRECIBOSCAJA
        With objRecibos
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Factura = _Factura
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .UNIDADMEDIDA = _UnidadMedida
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Mes is passed unchanged to CuentasxCobrar to pick which header period is adjusted.
    ''' </summary>
    Public Sub Eliminar(ByVal Mes As String)
        Dim objCuentasXCobrar As New CuentasxCobrar


        ' Ids were added as Integer; the loop variable turns each into a String and CInt turns it
        ' back for the lookups.
        For Each Id As String In _DetallesEliminados
            Dim objRecibos As New CapaDatos.TBLDETALLESRECIBOSCAJA
            ' Loading into Me overwrites this object's own fields, so after the loop they hold the
            ' last processed detail rather than what the caller had set.
            Me.CargarDetalle(CInt(Id))
            ' Only details with Naturaleza 2 and a non-empty Factura touch the receivables header;
            ' for example, a header with Creditos 500 and a detail with Valor 120 is saved with
            ' Creditos 380.
            If Naturaleza = 2 Then
                If Factura <> "" Then
                    objCuentasXCobrar.CargarEncabezado(Factura, Mes)
                    objCuentasXCobrar.Creditos = objCuentasXCobrar.Creditos - Valor
                    objCuentasXCobrar.ModificarEncabezado(Factura, Mes)
                End If
            End If
            ' The row is deleted only after the header adjustment, through a separate entity
            ' loaded by the same id.
            With objRecibos

                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()
            End With
        Next

        ' Emptying the queue stops a later call from deleting or adjusting the same ids again.
        _DetallesEliminados.Clear()
    End Sub

End Class
