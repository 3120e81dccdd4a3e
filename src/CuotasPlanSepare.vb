''' <summary>
''' Holds one installment row of TBLCUOTASPLANSEPARE in memory and moves it to and from the database
''' through the dOOdads-based table class in CapaDatos. Properties stage values. InsertarDetalle and
''' Modificar copy those values into a new row or a key-loaded row and save it, while CargarDetalle
''' copies a stored row back into the fields. Deletions by Id are queued with AgregarDetalleEliminar
''' and applied together by Eliminar, which empties the queue afterwards. CargarDetalles,
''' EliminarLinea and ValidarExistenciaLinea query by Numero or ReciboCaja on their own table
''' instance and leave this object's fields untouched.
''' </summary>
Public Class CuotasPlanSepare

    Private _Id As Integer
    Private _Numero As String
    Private _NumeroCuota As Integer
    Private _Valor As Decimal
    Private _Fecha As Date
    Private _SaldoActual As Decimal
    ''' <summary>
    ''' Queue of installment Ids waiting for Eliminar. Duplicates are not filtered, and the queue is
    ''' emptied only after Eliminar finishes its loop.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    Private _ReciboCaja As String

    ''' <summary>
    ''' Returns the live collection rather than a copy, so callers that add or remove items change
    ''' what Eliminar will delete.
    ''' </summary>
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

    Public Property NumeroCuota() As Integer
        Get
            Return _NumeroCuota
        End Get
        Set(ByVal Value As Integer)
            _NumeroCuota = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property

    Public Property SaldoActual() As Decimal
        Get
            Return _SaldoActual
        End Get
        Set(ByVal Value As Decimal)
            _SaldoActual = Value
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

    Public Property ReciboCaja() As String
        Get
            Return _ReciboCaja
        End Get
        Set(ByVal Value As String)
            _ReciboCaja = Value
        End Set
    End Property

    Public Sub InsertarDetalle()
        Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
        With loTable

            ' Each call uses a fresh table instance. AddNew starts a blank row, and every field
            ' except _Id is copied into it, so the saved row's Id is left to the data layer and
            ' this object's Id is not updated after Save.
            .AddNew()

            .Numero = _Numero
            .NumeroCuota = _NumeroCuota
            .Valor = _Valor
            .Fecha = _Fecha
            .SaldoActual = _SaldoActual
            .ReciboCaja = _ReciboCaja

            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Returns every installment with the given Numero, ordered by Id ascending. ToTable hands back
    ''' a new DataTable detached from loTable, so edits made to it are not saved.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
        With loTable

            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal

            .Query.AddOrderBy("Id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With
    End Function

    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
        With loTable

            ' Overwrites every field except the pending-deletion queue, and the row's Id becomes
            ' this object's Id.
            .LoadByPrimaryKey(Id)

            _Id = .Id
            _Numero = .Numero
            _NumeroCuota = .NumeroCuota
            _Valor = .Valor
            _Fecha = .Fecha
            _SaldoActual = .SaldoActual
            _ReciboCaja = .ReciboCaja

        End With
    End Sub

    Public Sub Modificar(ByVal Id As Integer)
        Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
        With loTable

            ' Updates the row found by the Id argument, not by _Id, so the caller chooses the
            ' target. All staged fields except Id are written back.
            .LoadByPrimaryKey(Id)

            .Numero = _Numero
            .NumeroCuota = _NumeroCuota
            .Valor = _Valor
            .Valor = _Valor
            .Fecha = _Fecha
            .SaldoActual = _SaldoActual
            .ReciboCaja = _ReciboCaja

            .Save()

        End With
    End Sub

    Public Sub Eliminar()
        ' The loop variable converts each queued Integer to String before it is used as the key.
        ' Each row is loaded, marked deleted and saved on its own.
        For Each Id As String In _DetallesEliminados
            Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
            With loTable

                .LoadByPrimaryKey(Id)
                .MarkAsDeleted()
                .Save()

            End With
        Next
        ' Clearing after the loop stops a second call from repeating the deletes. If a Save
        ' throws, this line is skipped and the whole queue stays, including rows already removed.
        _DetallesEliminados.Clear()
    End Sub


    Public Sub EliminarLinea(ByVal ReciboCaja As String)

        Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
        With loTable

            ' Loads the rows whose ReciboCaja matches exactly, ordered by Id, then marks deleted
            ' and saves. This method works on its own instance and ignores this object's fields.
            .Where.ReciboCaja.Value = ReciboCaja
            .Where.ReciboCaja.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal

            .Query.AddOrderBy("Id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            .MarkAsDeleted()
            .Save()

        End With
    End Sub


    Public Function ValidarExistenciaLinea(ByVal ReciboCaja As String) As Boolean
        Dim loTable As New CapaDatos.TBLCUOTASPLANSEPARE
        With loTable

            .Where.ReciboCaja.Value = ReciboCaja
            .Where.ReciboCaja.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal

            .Query.AddOrderBy("Id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' Returns True as soon as at least one installment carries this receipt number; an
            ' unmatched number yields False.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With
    End Function

End Class
