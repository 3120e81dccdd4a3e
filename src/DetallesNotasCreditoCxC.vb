' Keeps one note line in private fields and moves it to and from TBLDETALLESNOTASCREDITOCXC rows,
' where lines are grouped by Numero. A line is written as a new row from the fields, or written
' over an existing row chosen by key, and it is read back by key into the same fields. Deletion is
' deferred. Callers queue line Ids, and Eliminar later reloads each queued line into this object.
' For lines of Naturaleza 2 it lowers the invoice header's Creditos by the line's Valor, then
' deletes the row. All of this runs between Iniciar and Confirmar of one Transacciones object.
Imports CapaDatos
Imports MyGeneration.dOOdads


Public Class DetallesNotasCreditoCxC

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
    ''' Ids waiting for deletion. They are added by AgregarDetalleEliminar or by callers through
    ''' DetallesEliminados, and they are emptied only when Eliminar finishes without an exception. A
    ''' Collection used without keys accepts the same Id twice.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Hands out the live Collection rather than a copy, so whatever the caller adds or removes
    ''' changes the queue that Eliminar walks.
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
    ''' Anulado is always stored as 0, whatever _Anulado holds. _Id is not assigned after Save, so
    ''' the Id property keeps its earlier value.
    ''' </summary>
    Sub InsertarDetalle()
        Dim DNCXC As New TBLDETALLESNOTASCREDITOCXC
        With DNCXC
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
    ''' Filters on Numero equal to the argument and sorts by id ascending. ToTable builds a new
    ''' DataTable from the entity's DefaultView, so edits to the result are not tracked by the
    ''' entity.
    ''' </summary>
    Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim DNCXC As New TBLDETALLESNOTASCREDITOCXC
        With DNCXC
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return (.DefaultView.ToTable)
        End With
    End Function
    ''' <summary>
    ''' Overwrites every field, Id included, from the row with this key. Eliminar depends on this,
    ''' so after a deletion the properties describe the last line processed.
    ''' </summary>
    Sub CargarDetalle(ByVal Id As Integer)
        Dim DNCXC As New TBLDETALLESNOTASCREDITOCXC
        With DNCXC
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
    ''' The row is chosen by the argument, not by _Id. Every column, Numero included, is replaced
    ''' from the fields, so a line can be moved to another note, and Anulado is reset to 0.
    ''' </summary>
    Sub Modificar(ByVal Id As Integer)
        Dim DNCXC As New TBLDETALLESNOTASCREDITOCXC
        With DNCXC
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
    Public Sub Eliminar(ByVal Mes As String)
        Dim CXC As New CuentasxCobrar
        Dim Transaccion As New Transacciones
        Transaccion.Iniciar()
        Try
        ' Each queued Integer is converted to String here, then converted back to Integer
        ' implicitly when it is passed to CargarDetalle and LoadByPrimaryKey.
        For Each Id As String In _DetallesEliminados
            Dim DNCXC As New TBLDETALLESNOTASCREDITOCXC
            ' Reuses this object's own fields as scratch space for the line being deleted,
            ' replacing anything the caller had set.
            CargarDetalle(Id)
            ' Only Naturaleza 2 lines change the header. For example, Creditos 500 with Valor 120
            ' is saved as 380. Lines with any other Naturaleza are deleted with no header change.
            If Naturaleza = 2 Then
                ' CInt needs Factura to hold a numeric string. Otherwise the conversion throws
                ' before the row is deleted, and control moves to the Catch.
                CXC.CargarEncabezado(CInt(Factura), Mes)
                CXC.Creditos = CXC.Creditos - Valor
                CXC.ModificarEncabezado(Factura, Mes)
            End If
            With DNCXC
                .LoadByPrimaryKey(Id)
                .MarkAsDeleted()
                .Save()
            End With
        Next
        Transaccion.Confirmar()
        Catch ex As Exception
            Transaccion.Cancelar()
            ' Throw with no operand rethrows the original exception with its stack trace, after
            ' Cancelar has run.
            Throw
        End Try
        ' Reached only if every Save succeeds. If one throws, the work is rolled back and the
        ' queue keeps every Id.
        _DetallesEliminados.Clear()
    End Sub
End Class
