' Mirrors the credit-note line logic against TBLDETALLESNOTASCREDITOCXP, with fields that can be
' written as a new row, loaded by key, or written over a keyed row. Each note's lines are listed
' by Numero. Deletion uses a queue of Ids that Eliminar drains inside one Transacciones block.
' Unlike the receivable side, every deleted line adjusts the header's Debitos, downward for
' Naturaleza 2 and upward otherwise. The header is found by invoice, Mes and Nit.
Imports CapaDatos
Imports MyGeneration.dOOdads


Public Class DetallesNotasCreditoCxP
    Private _Id As Integer
    Private _Numero As String
    Private _Factura As String
    Private _Valor As Decimal
    Private _CuentaContable As String
    Private _Naturaleza As Integer
    Private _Anulado As Integer
    Private _Descripcion As String
    Dim _Ccostos As String
    ''' <summary>
    ''' Pending-deletion Ids. AgregarDetalleEliminar adds them, and only a successful Eliminar
    ''' clears them. Duplicate Ids are accepted because no key is used.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Returns the same Collection instance Eliminar iterates, so callers can change the queue
    ''' directly.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub
    Public Property Id() As Integer
        Get
            Return (_Id)
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property
    Public Property Numero() As String
        Get
            Return (_Numero)
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property
    Public Property Factura() As String
        Get
            Return (_Factura)
        End Get
        Set(ByVal Value As String)
            _Factura = Value
        End Set
    End Property
    Public Property Descripcion() As String
        Get
            Return (_Descripcion)
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return (_Valor)
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property
    Public Property Naturaleza() As Integer
        Get
            Return (_Naturaleza)
        End Get
        Set(ByVal Value As Integer)
            _Naturaleza = Value
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            Return (_CuentaContable)
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property
    Public Property Anulado() As Integer
        Get
            Return (_Anulado)
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return (_Ccostos)
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property


    ''' <summary>
    ''' Inserts a row from the current fields. Anulado is fixed at 0, and _Id is not refreshed after
    ''' Save.
    ''' </summary>
    Sub InsertarDetalle()
        Dim DNCXP As New TBLDETALLESNOTASCREDITOCXP
        With DNCXP
            .AddNew()
            .Numero = _Numero
            .Factura = _Factura
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .CCOSTOS = _Ccostos
            .Save()
        End With
    End Sub
   
    ''' <summary>
    ''' Lists the lines whose Numero equals the argument, in ascending id order, as a new DataTable
    ''' built from DefaultView.
    ''' </summary>
    Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim DNCXP As New TBLDETALLESNOTASCREDITOCXP
        With DNCXP
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return (.DefaultView.ToTable)
        End With
    End Function
    ''' <summary>
    ''' Replaces all fields, including Id, with the stored row. During Eliminar this leaves the
    ''' object describing the last line deleted.
    ''' </summary>
    Sub CargarDetalle(ByVal Id As Integer)
        Dim DNCXP As New TBLDETALLESNOTASCREDITOCXP
        With DNCXP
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
            _Ccostos = .CCOSTOS
        End With
    End Sub
    ''' <summary>
    ''' Uses the Id argument as the key instead of _Id. All columns are copied from the fields, and
    ''' Anulado is forced back to 0.
    ''' </summary>
    Sub Modificar(ByVal Id As Integer)
        Dim DNCXP As New TBLDETALLESNOTASCREDITOCXP
        With DNCXP
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Factura = _Factura
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .CCOSTOS = _Ccostos
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Mes and Nit are passed unchanged to every header lookup, so all queued lines must belong to
    ''' the same Mes and Nit pair, though their invoices may differ.
    ''' </summary>
    Public Sub Eliminar(ByVal Mes As String, ByVal Nit As String)
        Dim CXP As New CuentasxPagar
        Dim Transaccion As New Transacciones
        Transaccion.Iniciar()
        Try
        ' Queued Integers are read back as Strings and converted to Integer again for each load.
        For Each Id As String In _DetallesEliminados
            Dim DNCXP As New TBLDETALLESNOTASCREDITOCXP
            ' Loading into this instance overwrites any values the caller had placed in the
            ' properties.
            CargarDetalle(Id)
            ' Both branches change Debitos, in opposite directions. With Debitos 300 and Valor 50,
            ' a Naturaleza 2 line leaves 250, and any other Naturaleza leaves 350.
            If Naturaleza = 2 Then
                ' Factura is passed as a string here, with no CInt conversion. The single CXP
                ' object is created before the loop and shared by every iteration.
                CXP.CargarEncabezado(Factura, Mes, Nit)
                CXP.Debitos = CXP.Debitos - Valor
                CXP.ModificarEncabezado(Factura, Mes, Nit)
            Else
                CXP.CargarEncabezado(Factura, Mes, Nit)
                CXP.Debitos = CXP.Debitos + Valor
                CXP.ModificarEncabezado(Factura, Mes, Nit)
            End If
            
            ' The header is saved before the line is deleted, in the same transaction, so a
            ' failed delete rolls back the Debitos change.
            With DNCXP
                ' The key is converted explicitly here, while the call to CargarDetalle converts
                ' the same String implicitly.
                .LoadByPrimaryKey(CInt(Id))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        Transaccion.Confirmar()
        Catch ex As Exception
            Transaccion.Cancelar()
            ' Rethrows the original exception after Cancelar, so the caller still sees the
            ' failure.
            Throw
        End Try
        ' Reached only if every Save succeeds. If one throws, the queue keeps its Ids and their
        ' changes are rolled back.
        _DetallesEliminados.Clear()
    End Sub
End Class
