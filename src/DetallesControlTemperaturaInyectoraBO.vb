' Holds one temperature-control detail row: a Consecutivo, a date, a time, five Termocupla
' readings and a Firma. Each method writes or reads it through its own new
' DetallesControlTemperaturaInyectoraDAL. Set the properties before calling Insertar or Modificar;
' Cargar fills them from a row found by Id. Rows to delete can be queued with
' AgregarDetalleEliminar and then removed together by the parameterless Eliminar, which empties
' the queue afterwards. CargarDetalles and the two list methods return new DataTables and do not
' change the fields.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesControlTemperaturaInyectoraBO
    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Fecha As Date
    Private _Hora As Date
    Private _Termocupla1 As String
    Private _Termocupla2 As String
    Private _Termocupla3 As String
    Private _Termocupla4 As String
    Private _Termocupla5 As String
    Private _Firma As String

    Private _IdEnsamblado As String

    ''' <summary>
    ''' Queue of Ids waiting for the parameterless Eliminar. It is a VB Collection, so each Id is
    ''' stored as an object.
    ''' </summary>
    Private _DetallesEliminados As New Collection


    ''' <summary>
    ''' Returns the queue itself, not a copy, so callers can inspect or change the Ids that Eliminar
    ''' will delete.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return Me._DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only records the Id; nothing is deleted until the parameterless Eliminar runs. Adding the
    ''' same Id twice queues it twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        Me._DetallesEliminados.Add(Id)
    End Sub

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

    Public Property Fecha() As Date
        Get
            Return Me._Fecha
        End Get
        Set(ByVal Value As Date)
            Me._Fecha = Value
        End Set
    End Property

    Public Property Hora() As Date
        Get
            Return Me._Hora
        End Get
        Set(ByVal Value As Date)
            Me._Hora = Value
        End Set
    End Property

    Public Property Termocupla1() As String
        Get
            Return Me._Termocupla1
        End Get
        Set(ByVal Value As String)
            Me._Termocupla1 = Value
        End Set
    End Property

    Public Property Termocupla2() As String
        Get
            Return Me._Termocupla2
        End Get
        Set(ByVal Value As String)
            Me._Termocupla2 = Value
        End Set
    End Property

    Public Property Termocupla3() As String
        Get
            Return Me._Termocupla3
        End Get
        Set(ByVal Value As String)
            Me._Termocupla3 = Value
        End Set
    End Property

    Public Property Termocupla4() As String
        Get
            Return Me._Termocupla4
        End Get
        Set(ByVal Value As String)
            Me._Termocupla4 = Value
        End Set
    End Property

    Public Property Termocupla5() As String
        Get
            Return Me._Termocupla5
        End Get
        Set(ByVal Value As String)
            Me._Termocupla5 = Value
        End Set
    End Property

    Public Property Firma() As String
        Get
            Return Me._Firma
        End Get
        Set(ByVal Value As String)
            Me._Firma = Value
        End Set
    End Property


#Region "Metodos"
    ''' <summary>
    ''' Creates one row from nine fields. Id is not copied, so the value of the Id property plays no
    ''' part in the insert.
    ''' </summary>
    Public Sub Insertar()
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL


        With dtauDetallesControlTemperaturaInyectora
            .AddNew()
            .Consecutivo = Me._Consecutivo
            .Fecha = Me._Fecha
            .Hora = Me._Hora
            .Termocupla1 = Me._Termocupla1
            .Termocupla2 = Me._Termocupla2
            .Termocupla3 = Me._Termocupla3
            .Termocupla4 = Me._Termocupla4
            .Termocupla5 = Me._Termocupla5
            .Firma = Me._Firma
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Finds the row by the argument and overwrites its nine data fields with this object's values.
    ''' The Id property is not written, so the row keeps its key.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL

        With dtauDetallesControlTemperaturaInyectora
            .LoadByPrimaryKey(Id)
            .Consecutivo = Me._Consecutivo
            .Fecha = Me._Fecha
            .Hora = Me._Hora
            .Termocupla1 = Me._Termocupla1
            .Termocupla2 = Me._Termocupla2
            .Termocupla3 = Me._Termocupla3
            .Termocupla4 = Me._Termocupla4
            .Termocupla5 = Me._Termocupla5
            .Firma = Me._Firma
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes the single row with this Id: it loads the row, marks it with MarkAsDeleted, and Save
    ''' carries out the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL

        With dtauDetallesControlTemperaturaInyectora
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when the key lookup returned at least one row and False otherwise.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL

        With dtauDetallesControlTemperaturaInyectora
            .LoadByPrimaryKey(Id)
            If dtauDetallesControlTemperaturaInyectora.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns all rows in ascending Id order as a new DataTable copied from the DAL's DefaultView.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL

        With dtauDetallesControlTemperaturaInyectora
            .Query.AddOrderBy(DetallesControlTemperaturaInyectoraDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function


    ''' <summary>
    ''' Takes no argument and reads the Id property instead, wrapping it as %Id%. With Id 7 the
    ''' pattern is %7%, so the LIKE filter matches 7, 17, 70 and similar keys.
    ''' </summary>
    Public Function ListarPorCodigo() As DataTable
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL

        With dtauDetallesControlTemperaturaInyectora
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = WhereParameter.Operand.Like

            .Query.AddOrderBy(DetallesControlTemperaturaInyectoraDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function


    ''' <summary>
    ''' Copies every column of the row with this Id, Id included, into the fields.
    ''' </summary>
    Public Sub Cargar(ByVal Id As Integer)
        Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL

        With dtauDetallesControlTemperaturaInyectora
            .LoadByPrimaryKey(Id)
            Me._Id = .Id
            Me._Consecutivo = .Consecutivo
            Me._Fecha = .Fecha
            Me._Hora = .Hora
            Me._Termocupla1 = .Termocupla1
            Me._Termocupla2 = .Termocupla2
            Me._Termocupla3 = .Termocupla3
            Me._Termocupla4 = .Termocupla4
            Me._Termocupla5 = .Termocupla5
            Me._Firma = .Firma
        End With
    End Sub


    ''' <summary>
    ''' Deletes the queued Ids one at a time, each with its own DAL. Each item is converted to
    ''' String for the Id filter, and the matching rows are loaded, marked deleted and saved.
    ''' </summary>
    Public Sub Eliminar()
        Dim trans As New Transacciones

        For Each ele As String In Me._DetallesEliminados
            Dim dtauDetallesControlTemperaturaInyectora As New DetallesControlTemperaturaInyectoraDAL
            With dtauDetallesControlTemperaturaInyectora
                .Where.Id.Value = ele
                .Query.AddOrderBy(DetallesControlTemperaturaInyectoraDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Reached only after the loop finishes. If a Save throws, every queued Id stays in the
        ' collection, including those already deleted.
        Me._DetallesEliminados.Clear()
    End Sub

    ''' <summary>
    ''' Returns all rows whose Consecutivo equals the argument, in Id order, as a new DataTable. If
    ''' nothing matches, the table is empty.
    ''' </summary>
    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim MediaDAL As New DetallesControlTemperaturaInyectoraDAL
        With MediaDAL

            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = WhereParameter.Operand.Equal

            .Query.AddOrderBy(DetallesControlTemperaturaInyectoraDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

#End Region
End Class
