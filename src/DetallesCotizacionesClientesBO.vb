' Holds one quotation detail line: Id, Consecutivo, Referencia, Descripcion and two Decimal
' amounts, Semestre1 and Semestre2. Each method saves or reads it through its own new
' DetallesCotizacionesClientesDAL. Set the properties before calling Insertar or Modificar; Cargar
' fills them from the row with a given Id. Ids queued with AgregarDetalleEliminar are removed in
' one pass by the parameterless Eliminar, which then empties the queue. CargarDetalles returns the
' lines that share one Consecutivo.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesCotizacionesClientesBO

    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Referencia As String
    Private _Descripcion As String
    Private _Semestre1 As Decimal
    Private _Semestre2 As Decimal
    Private _IdEnsamblado As String
    ''' <summary>
    ''' Pending Ids for the parameterless Eliminar, kept in a VB Collection that allows the same Id
    ''' more than once.
    ''' </summary>
    Private _DetallesEliminados As New Collection


    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal Value As Integer)
            Me._Id = Value
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return Me._Consecutivo
        End Get
        Set(ByVal Value As Integer)
            Me._Consecutivo = Value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return Me._Referencia
        End Get
        Set(ByVal Value As String)
            Me._Referencia = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal Value As String)
            Me._Descripcion = Value
        End Set
    End Property

    Public Property Semestre1() As Decimal
        Get
            Return Me._Semestre1
        End Get
        Set(ByVal Value As Decimal)
            Me._Semestre1 = Value
        End Set
    End Property

    Public Property Semestre2() As Decimal
        Get
            Return Me._Semestre2
        End Get
        Set(ByVal Value As Decimal)
            Me._Semestre2 = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the live collection, so changes made through it affect what the parameterless
    ''' Eliminar deletes.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return Me._DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Queues the Id only; the database is untouched until the parameterless Eliminar runs.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        Me._DetallesEliminados.Add(Id)
    End Sub


#Region "Métodos"
    ''' <summary>
    ''' Copies all six fields, Id included, into the new row before Save.
    ''' </summary>
    Public Sub Insertar()
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes
            .AddNew()
            .Id = Me._Id
            .Consecutivo = Me._Consecutivo
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Semestre1 = Me._Semestre1
            .Semestre2 = Me._Semestre2
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The argument finds the row. Me._Id is assigned too, but the row's key, numbered by the
    ''' database, never changes.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes
            .LoadByPrimaryKey(Id)
            .Id = Me._Id
            .Consecutivo = Me._Consecutivo
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Semestre1 = Me._Semestre1
            .Semestre2 = Me._Semestre2
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by Id, marks it deleted, and Save removes it. The queue of pending Ids is not
    ''' consulted.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Works through the queue with a new DAL for each item. The stored Id is turned into a String
    ''' for the Id filter, and the matching rows are loaded, marked deleted and saved.
    ''' </summary>
    Public Sub Eliminar()
        Dim trans As New Transacciones

        For Each ele As String In Me._DetallesEliminados
            Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL
            With dtauDetallesCotizacionesClientes
                .Where.Id.Value = ele
                .Query.AddOrderBy(DetallesCotizacionesClientesDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Runs only after every item has been processed, so if a Save throws, the queue keeps all
        ' its Ids.
        Me._DetallesEliminados.Clear()
    End Sub

    ''' <summary>
    ''' Returns False when LoadByPrimaryKey finds no row for the Id and True otherwise.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes
            .LoadByPrimaryKey(Id)
            If dtauDetallesCotizacionesClientes.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns every line in ascending Id order as a new DataTable copied from the view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes
            .Query.AddOrderBy(DetallesCotizacionesClientesDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function


    ''' <summary>
    ''' Uses the Id property, not an argument. Id 3 gives the pattern %3%, so LIKE matches any key
    ''' whose text contains 3, such as 3, 13 or 30.
    ''' </summary>
    Public Function ListarPorCodigo() As DataTable
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes

            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = WhereParameter.Operand.Like

            .Query.AddOrderBy(DetallesCotizacionesClientesDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function


    ''' <summary>
    ''' Overwrites all six fields from the row found by Id.
    ''' </summary>
    Public Sub Cargar(ByVal Id As Integer)
        Dim dtauDetallesCotizacionesClientes As New DetallesCotizacionesClientesDAL

        With dtauDetallesCotizacionesClientes
            .LoadByPrimaryKey(Id)
            Me._Id = .Id
            Me._Consecutivo = .Consecutivo
            Me._Referencia = .Referencia
            Me._Descripcion = .Descripcion
            Me._Semestre1 = .Semestre1
            Me._Semestre2 = .Semestre2
        End With
    End Sub

    ''' <summary>
    ''' Returns the lines whose Consecutivo equals the argument, in Id order, as a new DataTable. If
    ''' none match, the table is empty.
    ''' </summary>
    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim MediaDAL As New DetallesCotizacionesClientesDAL
        With MediaDAL

            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = WhereParameter.Operand.Equal

            .Query.AddOrderBy(DetallesCotizacionesClientesDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
#End Region
End Class
