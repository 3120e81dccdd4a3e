' Holds one accounting movement line in memory and moves it to and from the
' TBLMOVIMIENTOSCONTABLES table through the CapaDatos entity. InsertarDetalle and Modificar write
' the fields to a new or an existing row, CargarDetalle fills the fields from a row, and
' CargarDetalles returns the lines of a document number as a table. Deletions are queued by Id
' with AgregarDetalleEliminar and carried out together by Eliminar. Eliminar reloads each queued
' line into this same object before deleting it, and may adjust a payable through CuentasxPagar.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Public Class DetallesNotasInternas

#Region "Atributos"
    Private _Id As Integer
    Private _Numero As String
    Private _Anulado As Integer
    Private _CuentaContable As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Debitos As Decimal
    Private _Creditos As Decimal
    Private _Naturaleza As Integer
    Private _Ccostos As String
    Private _Nit As String
    ''' <summary>
    ''' Ids waiting for deletion. The list lives only in this object, so Ids queued on another
    ''' instance are never processed here.
    ''' </summary>
    Private _DetallesEliminados As New Collection
#End Region

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Appends without checking for duplicates. Nothing is deleted until Eliminar runs.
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
    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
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
    Public Property Debitos() As Decimal
        Get
            Return _Debitos
        End Get
        Set(ByVal Value As Decimal)
            _Debitos = Value
        End Set
    End Property
    Public Property Creditos() As Decimal
        Get
            Return _Creditos
        End Get
        Set(ByVal Value As Decimal)
            _Creditos = Value
        End Set
    End Property
    Public Property Naturaleza() As Integer
        Get
            Return _Naturaleza
        End Get
        Set(ByVal Value As Integer)
            _Naturaleza = Value
        End Set
    End Property
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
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
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
        End Set
    End Property

    ''' <summary>
    ''' Id and Valor are not written. Anulado is stored as 0 whatever the Anulado property holds, so
    ''' every line added here starts with Anulado at 0.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim Movimientos As New CapaDatos.TBLMOVIMIENTOSCONTABLES
        With Movimientos
            .AddNew()
            .Numero = _Numero
            .Ccostos = _Ccostos
            .NIT = _Nit
            .Debito = _Debitos
            .Credito = _Creditos
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Returns every line whose Numero equals the argument, sorted by id ascending. ToTable copies
    ''' the loaded rows into a new DataTable, so edits to the result do not reach the entity.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim Detalles As New CapaDatos.TBLMOVIMIENTOSCONTABLES
        With Detalles
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Only these fields are loaded. Valor keeps whatever value it held before.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim Detalles As New CapaDatos.TBLMOVIMIENTOSCONTABLES
        With Detalles
            .LoadByPrimaryKey(Id)
            ' Each field below is overwritten from the loaded row. A later Modificar with no
            ' changes therefore writes the same values back, except Anulado, which it sets to 0.
            _Id = .Id
            _Numero = .Numero
            _Ccostos = .Ccostos
            _Nit = .NIT
            _Debitos = .Debito
            _Creditos = .Credito
            _Descripcion = .Descripcion
            _CuentaContable = .Cuentacontable
            _Naturaleza = .Naturaleza
            _Anulado = .Anulado
            _Descripcion = .Descripcion
        End With
    End Sub
    ''' <summary>
    ''' The row is chosen by the Id argument, not by the Id property. Every editable column is
    ''' replaced from this object's fields, and Anulado is set to 0 even if the row held another
    ''' value.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim Movimientos As New CapaDatos.TBLMOVIMIENTOSCONTABLES
        With Movimientos
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Ccostos = _Ccostos
            .NIT = _Nit
            .Debito = _Debitos
            .Credito = _Creditos
            .Descripcion = _Descripcion
            .Cuentacontable = _CuentaContable
            .Naturaleza = _Naturaleza
            .Anulado = 0
            .Descripcion = _Descripcion
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' For each queued Id, the line is first loaded into this object, because its Numero and
    ''' Naturaleza decide the payable adjustment. Then the line is deleted. When Naturaleza is 1,
    ''' the payable for that document and month is reduced by the line's Debitos.
    ''' </summary>
    Public Sub Eliminar(ByVal Mes As String)
        Dim objCPagar As New CuentasxPagar
        For Each Id As String In _DetallesEliminados
            Dim DElimina As New CapaDatos.TBLMOVIMIENTOSCONTABLES
            ' Loading into Me overwrites this object's own fields. After Eliminar finishes they
            ' hold the values of the last queued line.
            Me.CargarDetalle(Id)
            If Naturaleza = 1 Then
                MsgBox(Numero)
                objCPagar.ListarPorDocumento(Numero, Mes)
                ' Example: a payable of 500 for the document and month, with a deleted line whose
                ' Debitos is 120, is saved back as 380.
                objCPagar.Valor = objCPagar.Valor - Debitos
                objCPagar.ModificarPorDocumento(Numero, Mes)
            End If
            With DElimina
                .LoadByPrimaryKey(Id)
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Clearing after the loop stops a later Eliminar call from processing the same Ids again.
        ' If a Save throws first, the queue is left as it was, including Ids already deleted.
        _DetallesEliminados.Clear()
    End Sub
End Class
