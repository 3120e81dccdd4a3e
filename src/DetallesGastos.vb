''' <summary>
''' Keeps one TBLDETALLESGASTOS row in private fields and copies it to and from the table by primary
''' key ID. InsertarDetalle and Modificar write the fields but always store Anulado as 0.
''' CargarDetalle reads a row back, and CargarDetalles lists the rows for a number. Eliminar deletes
''' the IDs queued through AgregarDetalleEliminar. Before deleting a row whose Naturaleza is 1,
''' Eliminar subtracts that row's Valor from the CuentasxPagar record for the same number and month.
''' None of these methods opens a transaction, so each Save stands on its own.
''' </summary>
Public Class DetallesGastos

    Private _Id As Integer
    Private _Numero As String
    Private _Anulado As Integer
    Private _CuentaContable As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Naturaleza As Integer
    Private _Ccostos As String
    Private _Nit As String

    ''' <summary>
    ''' Queue of IDs for Eliminar. Duplicates are kept, and the queue is cleared only after the
    ''' whole loop finishes.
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

    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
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

    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property

    ''' <summary>
    ''' Anulado is stored as 0 whatever _Anulado holds. Descripcion is assigned twice with the same
    ''' value, so the second assignment changes nothing.
    ''' </summary>
    Public Sub InsertarDetalle()

        Dim objDetalle As New CapaDatos.TBLDETALLESGASTOS

        With objDetalle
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
    ''' Returns the rows for one number, sorted by id ascending, as a new DataTable copied from the
    ''' default view. A number with no rows gives an empty table.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable

        Dim objDetalle As New CapaDatos.TBLDETALLESGASTOS

        With objDetalle
            .Where.Numero.Value = Numero
            .Where.Numero.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Loads only Id, Numero, Valor, Descripcion, CuentaContable, Naturaleza and Anulado. _Ccostos
    ''' and _Nit keep whatever they held before, and a later Modificar writes those older values
    ''' back.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)

        Dim objDetalle As New CapaDatos.TBLDETALLESGASTOS

        With objDetalle
            .LoadByPrimaryKey(Id)

            _Id = .Id
            _Numero = .Numero
            _Valor = .Valor
            _Descripcion = .Descripcion
            _CuentaContable = .Cuentacontable
            _Naturaleza = .Naturaleza
            _Anulado = .Anulado
            _Descripcion = .Descripcion

        End With

    End Sub


    ''' <summary>
    ''' Overwrites the row with this ID from the current fields and resets Anulado to 0.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)

        Dim objDetalle As New CapaDatos.TBLDETALLESGASTOS

        With objDetalle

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
    ''' CargarDetalle overwrites this object's fields for each queued ID, so after the loop the
    ''' properties hold the last processed row. For example, a detail row with Naturaleza 1 and
    ''' Valor 50, against a CuentasxPagar Valor of 200 for that number and month, saves the account
    ''' as 150 before the detail row is deleted. MsgBox shows the number once for each such row.
    ''' </summary>
    Public Sub Eliminar(ByVal Mes As String)

        Dim ID As String

        Dim CuentasxPagar As New CuentasxPagar

        For Each ID In _DetallesEliminados

            Dim objDetalle As New CapaDatos.TBLDETALLESGASTOS
            ' The String loop variable is converted to Integer to match CargarDetalle's parameter.
            ' Loading here also sets Naturaleza, Numero and Valor, which the account adjustment
            ' below reads.
            CargarDetalle(ID)
            If Naturaleza = 1 Then
                MsgBox(Numero)
                CuentasxPagar.ListarPorDocumento(Numero, Mes)
                CuentasxPagar.Valor = CuentasxPagar.Valor - Valor

                CuentasxPagar.ModificarPorDocumento(Numero, Mes)
            End If
            With objDetalle

                .LoadByPrimaryKey(ID)

                .MarkAsDeleted()

                .Save()

            End With


        Next

        ' Reached only if every row was processed. An exception partway leaves the earlier account
        ' changes and deletions saved while the queue still holds all IDs.
        _DetallesEliminados.Clear()

    End Sub

End Class
