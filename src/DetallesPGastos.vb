' Handles the detail lines of a CapaDatos.TBLPGASTOS2 document, which share a Numero: one line is
' inserted, updated or loaded through the instance fields, and all lines of a Numero are listed as
' a table. Deletion takes two steps. AgregarDetalleEliminar queues Ids in DetallesEliminados, and
' a later call to Eliminar deletes every queued row and then empties the queue. The queue lives on
' the instance, so queueing and Eliminar must use the same object.
Option Strict On
Option Explicit On 

Public Class DetallesPGastos

    '##############################################################################################################################
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Read-only reference to the live queue, so callers can inspect it or call its Clear, but
    ''' cannot replace it.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only queues the Id and does not touch the database. Duplicates are not filtered, and each
    ''' entry is processed in turn by Eliminar.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    '##############################################################################################################################

    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Private _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Private _Ccostos As String
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Private _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Private _Naturaleza As Integer
    Public Property Naturaleza() As Integer
        Get
            Return _Naturaleza
        End Get
        Set(ByVal Value As Integer)
            _Naturaleza = Value
        End Set
    End Property

    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property

    Private _Anulado As Integer
    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property

    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes a new line from the fields. Anulado is always stored as 0 whatever the Anulado
    ''' property holds, so a new line never starts as annulled.
    ''' </summary>
    Public Sub InsertarDetalle()
        With New CapaDatos.TBLPGASTOS2

            .AddNew()
            .Numero = _Numero
            .Ccostos = _Ccostos
            .NIT = _Nit
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Exact match on Numero, ordered by id ascending. A Numero with no lines returns an empty
    ''' table, not Nothing.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        With New CapaDatos.TBLPGASTOS2

            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable

        End With
    End Function

    ''' <summary>
    ''' Loads one line by key and copies every column into the fields, including Id and the stored
    ''' Anulado value, so a following Modificar writes back the same data.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        With New CapaDatos.TBLPGASTOS2

            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Ccostos = .Ccostos
            _Nit = .NIT
            _Valor = .Valor
            _Descripcion = .Descripcion
            _CuentaContable = .Cuentacontable
            _Naturaleza = .Naturaleza
            _Anulado = .Anulado
            _Descripcion = .Descripcion

        End With
    End Sub

    ''' <summary>
    ''' As in InsertarDetalle, Anulado is reset to 0 on every update, so saving an annulled line
    ''' through this method clears its annulled state.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        With New CapaDatos.TBLPGASTOS2

            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Ccostos = _Ccostos
            .NIT = _Nit
            .Valor = _Valor
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' The Mes argument is not read; only the queued Ids decide which rows are removed.
    ''' </summary>
    Public Sub Eliminar(ByVal Mes As String)

        With New CuentasxPagar

            Dim sTarea As String

            For Each sTarea In Me.DetallesEliminados

                With New CapaDatos.TBLPGASTOS2

                    ' Queue entries are Integers from AgregarDetalleEliminar, converted through
                    ' the String loop variable and back with CInt. Each row is then loaded, marked
                    ' deleted and saved on its own.
                    .LoadByPrimaryKey(CInt(sTarea))
                    .MarkAsDeleted()
                    .Save()

                End With

            Next
            ' Emptying the queue after the loop stops a later call from deleting the same Ids
            ' again. If a Save throws, this line is skipped and every queued Id stays in place,
            ' including ones already deleted.
            DetallesEliminados.Clear()

        End With
    End Sub

End Class
