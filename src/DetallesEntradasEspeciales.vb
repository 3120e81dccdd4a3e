' Holds one detail line of a special stock entry in private fields and moves it to and from the
' TBLDETALLESENTRADASESPECIALES table through dOOdads entity objects. InsertarDetalle, Modificar
' and CargarDetalle copy the same fourteen data columns between the fields and a table row, with
' CargarDetalle also reading ID, while CargarDetalles returns every line of one entry number as a
' table. Ids queued with AgregarDetalleEliminar are handled later by Eliminar, which loads each
' line into this same instance, takes its quantity back out of the matching kardex record and
' deletes the row. Because of that reuse, field values set before Eliminar are replaced by those
' of the last line it handled.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class DetallesEntradasEspeciales

    ''' <summary>
    ''' Filled only by CargarDetalle or the Id setter; InsertarDetalle returns the new key without
    ''' storing it here.
    ''' </summary>
    Private _Id As Integer
    Private _Numero As String
    Private _Anulado As Integer
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _Ccostos As String
    Private _Valor As Decimal
    Private _TarifaIva As Decimal
    Private _Serie As String
    Private _Rollo As Integer
    Private _Observacion As String
    Private _Factura As String
    Private _Ensamblado As Integer
    Private _Descuento As Decimal

    ''' <summary>
    ''' Ids waiting for Eliminar, kept in insertion order in a 1-based VB Collection; adding the
    ''' same id twice queues it twice.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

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

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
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

    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Value As String)
            _Factura = Value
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

    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal Value As String)
            _Serie = Value
        End Set
    End Property

    Public Property Rollo() As Integer
        Get
            Return _Rollo
        End Get
        Set(ByVal Value As Integer)
            _Rollo = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row from the current field values and returns ID as read after Save. Id is not
    ''' updated, so a later Modificar on this row needs the returned value passed in.
    ''' </summary>
    Public Function InsertarDetalle() As Integer
        Dim Entrada As New TBLDETALLESENTRADASESPECIALES
        With Entrada
            .AddNew()
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .FACTURA = _Factura
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .OBSERVACION = _Observacion
            .CCOSTOS = _Ccostos
            .SERIE = _Serie
            .ROLLO = _Rollo
            .Save()
            Return .ID
        End With
    End Function

    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim Entrada As New TBLDETALLESENTRADASESPECIALES
        With Entrada
            ' Only rows whose NUMERO equals the given number are loaded, ordered by ID ascending;
            ' the fields of this instance are not touched.
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' ToTable builds a new DataTable copied from the loaded view, so edits to it do not
            ' reach the entity.
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Overwrites every field, Id included, with the stored row, discarding values set earlier
    ''' through the properties.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim Encabezado As New TBLDETALLESENTRADASESPECIALES
        With Encabezado
            .LoadByPrimaryKey(Id)
            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Cantidad = .CANTIDAD
            _Descuento = .DESCUENTO
            _TarifaIva = .TARIFAIVA
            _Factura = .FACTURA
            _Ensamblado = .ENSAMBLADO
            _Anulado = .ANULADO
            _Observacion = .OBSERVACION
            _Ccostos = .CCOSTOS
            _Serie = .SERIE
            _Rollo = .ROLLO
        End With
    End Sub

    ''' <summary>
    ''' Writes all fourteen fields over the row with key Id, NUMERO included, so a field never set
    ''' or loaded is stored as its default (Nothing or 0); loading with CargarDetalle first keeps
    ''' unchanged columns as they were.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim Entrada As New TBLDETALLESENTRADASESPECIALES
        With Entrada
            .LoadByPrimaryKey(Id)
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .DESCUENTO = _Descuento
            .TARIFAIVA = _TarifaIva
            .FACTURA = _Factura
            .ENSAMBLADO = _Ensamblado
            .ANULADO = _Anulado
            .OBSERVACION = _Observacion
            .CCOSTOS = _Ccostos
            .SERIE = _Serie
            .ROLLO = _Rollo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes each queued line after reversing its effect on the kardex. The steps per id must
    ''' stay in this order, because the kardex keys and the quantity come from the fields that
    ''' CargarDetalle fills.
    ''' </summary>
    Public Sub Eliminar()
        Dim Entrada As String
        Dim Hechos As Integer = 0
        ' Any exception stops the loop and is passed on to the caller. Ids already deleted leave
        ' the queue; the remaining ids stay queued.
        Try
            ' Entrada is a String, so each Integer id is converted to text here and back to
            ' Integer when passed to CargarDetalle and LoadByPrimaryKey.
            For Each Entrada In _DetallesEliminados
                Dim DetallesEntradas As New TBLDETALLESENTRADASESPECIALES
                With DetallesEntradas
                    Dim E As New EntradasEspeciales
                    Dim Kar As New Movimientos

                    CargarDetalle(Entrada)
                    ' The header is found by the Numero just loaded; its Bodega and Mes, together
                    ' with the line's Ccostos and Referencia, name the kardex record.
                    E.CargarEncabezado(Numero)

                    If Kar.ValidarExistencia(E.Bodega, E.Mes, Ccostos, Referencia) = True Then
                        ' Takes the deleted quantity back out of the special-entries total: 10
                        ' minus a Cantidad of 4 leaves 6. When no kardex record matches, the row
                        ' is still deleted with no kardex change.
                        Kar.EntradasEspeciales = (Kar.EntradasEspeciales - Cantidad)
                        Kar.Modificar(E.Bodega, E.Mes, Ccostos, Referencia)
                    End If

                    .LoadByPrimaryKey(Entrada)
                    .MarkAsDeleted()
                    .Save()
                End With
                ' Counts only ids whose row was saved as deleted; the Catch uses this count to
                ' trim the queue.
                Hechos += 1
            Next
        Catch ex As Exception
            Dim r As String = ex.ToString
            For i As Integer = 1 To Hechos
                ' Collection indexes start at 1, so removing index 1 Hechos times drops the first
                ' Hechos ids. A queue of 7, 9, 12 that fails on 12 has Hechos 2 and keeps only 12.
                _DetallesEliminados.Remove(1)
            Next
            Throw
        End Try
        ' Reached only when every queued id succeeded.
        _DetallesEliminados.Clear()
    End Sub

End Class
