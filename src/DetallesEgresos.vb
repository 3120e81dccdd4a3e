' Holds one line of an Egresos document and reads and writes it in TBLDETALLESEGRESOS through the
' CapaDatos entity. To add a line, a caller fills the properties and calls InsertarDetalle. To
' edit one, it calls CargarDetalle, changes the fields and calls Modificar. CargarDetalles lists
' the lines of one document number. Deletions are queued with AgregarDetalleEliminar and carried
' out by Eliminar. For a queued line with Naturaleza 1 and an invoice, Eliminar also lowers the
' debits of the matching CuentasxPagar header, so it needs that header's month.
Imports CapaDatos
Public Class DetallesEgresos

    Private _Id As Integer
    Private _Numero As String
    Private _Factura As String
    Private _Valor As Decimal
    Private _CuentaContable As String
    Private _Naturaleza As Integer
    Private _Anulado As Integer
    Private _Descripcion As String
    Private _Nit As String
    Private _OrdenPago As String
    Private _Ccostos As String
    Private _Cantidad As Decimal
    ''' <summary>
    ''' Row ids waiting for Eliminar. It stays filled until Eliminar clears it at the end of its
    ''' loop.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only queues the id; the row and any payable header stay unchanged until Eliminar.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub
    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property
    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal Value As String)
            _Factura = Value
        End Set
    End Property
    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property
    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Property Naturaleza() As Integer
        Get
            Return _Naturaleza
        End Get
        Set(ByVal Value As Integer)
            _Naturaleza = Value
        End Set
    End Property
    Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property
    Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property
    Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property
    Property OrdenPago() As String
        Get
            Return _OrdenPago
        End Get
        Set(ByVal Value As String)
            _OrdenPago = Value
        End Set
    End Property

    Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property
    Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property
    ''' <summary>
    ''' Anulado is written as 0 whatever the field holds, so a new line is stored as not annulled.
    ''' Descripcion is assigned twice with the same value. _Id is not copied; the key comes from the
    ''' database.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim auxDetalle As New CapaDatos.TBLDETALLESEGRESOS
        With auxDetalle
            .AddNew()
            .Numero = _Numero
            .Factura = _Factura
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .Nit = _Nit
            .Ordenpago = _OrdenPago
            .CCOSTOS = _Ccostos
            .CANTIDAD = _Cantidad
            .save()
        End With
    End Sub

    ''' <summary>
    ''' Lines of one Numero, sorted by id ascending and returned as a standalone DataTable.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim auxDetalle As New CapaDatos.TBLDETALLESEGRESOS
        With auxDetalle
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return auxDetalle.DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Fills every field, Id included, from the stored row.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim auxDetalle As New CapaDatos.TBLDETALLESEGRESOS
        With auxDetalle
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
            _Nit = .Nit
            _OrdenPago = .Ordenpago
            _Ccostos = .CCOSTOS
            _Cantidad = .CANTIDAD
        End With
    End Sub

    ''' <summary>
    ''' Looks the row up by the Id argument and rewrites every column except Numero, so the line
    ''' stays with its original document. Anulado is reset to 0 on each edit, whatever the field
    ''' holds.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim auxDetalle As New CapaDatos.TBLDETALLESEGRESOS
        With auxDetalle
            .LoadByPrimaryKey(Id)
            .Factura = _Factura
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .Nit = _Nit
            .Ordenpago = _OrdenPago
            .CCOSTOS = _Ccostos
            .CANTIDAD = _Cantidad
            .save()
        End With
    End Sub
    ''' <summary>
    ''' Mes is used only to pick the CuentasxPagar header, together with Factura and Nit.
    ''' </summary>
    Public Sub Eliminar(ByVal Mes As String)
        Dim auxCxP As New CuentasxPagar
        For Each item As String In _DetallesEliminados
            ' A fresh entity for each id, separate from the one CargarDetalle loads into.
            Dim auxDetalle As New CapaDatos.TBLDETALLESEGRESOS
            ' Reads the row before it is deleted, so that its Naturaleza, Factura, Valor and Nit
            ' are known. This overwrites this object's own fields, so after Eliminar the
            ' properties hold the last deleted line, not what the caller set.
            CargarDetalle(CInt(item))

            ' Only lines with Naturaleza 1 and a Factura change accounts payable. Other lines are
            ' simply deleted.
            If Naturaleza = 1 Then
                If Factura <> "" Then
                    auxCxP.CargarEncabezado(Factura, Mes, Nit)
                    ' Takes the line's amount off the header's debits, then saves the header under
                    ' the same key. For example, Debitos 500 and Valor 120 leave 380.
                    auxCxP.Debitos = auxCxP.Debitos - Valor
                    auxCxP.ModificarEncabezado(Factura, Mes, Nit)
                End If
            End If
            With auxDetalle
                .LoadByPrimaryKey(CInt(item))
                .MarkAsDeleted()
                .save()

            End With
        Next
        ' Reached only when every deletion and header update has finished. If one of them throws,
        ' every queued id stays in the queue.
        _DetallesEliminados.Clear()
    End Sub

End Class
