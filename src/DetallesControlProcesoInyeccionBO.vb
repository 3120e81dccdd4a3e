' Keeps one row of DetallesControlProcesoInyeccionDAL in private fields, together with a queue of
' Ids to delete later. Rows are keyed by Id and carry a Consecutivo, which CargarDetalles uses to
' fetch every row that shares one Consecutivo. Cargar, Insertar and Modificar move a single row
' between the fields and a fresh data object, in the same way as the two business objects above.
' Deletion works two ways: Eliminar(Id) removes one row at once, while AgregarDetalleEliminar
' collects Ids in DetallesEliminados and the parameterless Eliminar deletes them all and then
' empties the queue.
Imports System
Imports CapaDatos
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI
Imports MyGeneration.dOOdads

Public Class DetallesControlProcesoInyeccionBO
#Region "Atributos"
    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _Fecha As DateTime
    Private _Hora As DateTime
    Private _M1 As String
    Private _M2 As String
    Private _M3 As String
    Private _M4 As String
    Private _M5 As String
    Private _MD1 As String
    Private _MD2 As String
    Private _MD3 As String
    Private _MD4 As String
    Private _MD5 As String
    Private _T1 As String
    Private _T2 As String
    Private _T3 As String
    Private _T4 As String
    Private _T5 As String
    Private _Firma As String
    Private _IdEnsamblado As String
    ''' <summary>
    ''' Holds the Ids queued by AgregarDetalleEliminar. It lives as long as this instance and is
    ''' emptied only by the parameterless Eliminar, so Ids queued on one instance are never seen by
    ''' another.
    ''' </summary>
    Private _DetallesEliminados As New Collection

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Returns the live collection, not a copy, so a caller that adds or removes items changes what
    ''' the parameterless Eliminar will delete.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return Me._DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Only queues the Id, and nothing touches the database until the parameterless Eliminar runs.
    ''' Adding the same Id twice queues it twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        Me._DetallesEliminados.Add(Id)
    End Sub

    ''' <summary>
    ''' Id is the key that Modificar, Eliminar(Id), ValidarExistencia and Cargar pass to
    ''' LoadByPrimaryKey, and it is also the value that ListarPorCodigo filters on.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal Value As Integer)
            _Consecutivo = Value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Public Property Hora() As DateTime
        Get
            Return _Hora
        End Get
        Set(ByVal Value As DateTime)
            _Hora = Value
        End Set
    End Property

    Public Property M1() As String
        Get
            Return _M1
        End Get
        Set(ByVal Value As String)
            _M1 = Value
        End Set
    End Property

    Public Property M2() As String
        Get
            Return _M2
        End Get
        Set(ByVal Value As String)
            _M2 = Value
        End Set
    End Property

    Public Property M3() As String
        Get
            Return _M3
        End Get
        Set(ByVal Value As String)
            _M3 = Value
        End Set
    End Property

    Public Property M4() As String
        Get
            Return _M4
        End Get
        Set(ByVal Value As String)
            _M4 = Value
        End Set
    End Property

    Public Property M5() As String
        Get
            Return _M5
        End Get
        Set(ByVal Value As String)
            _M5 = Value
        End Set
    End Property

    Public Property MD1() As String
        Get
            Return _MD1
        End Get
        Set(ByVal Value As String)
            _MD1 = Value
        End Set
    End Property

    Public Property MD2() As String
        Get
            Return _MD2
        End Get
        Set(ByVal Value As String)
            _MD2 = Value
        End Set
    End Property

    Public Property MD3() As String
        Get
            Return _MD3
        End Get
        Set(ByVal Value As String)
            _MD3 = Value
        End Set
    End Property

    Public Property MD4() As String
        Get
            Return _MD4
        End Get
        Set(ByVal Value As String)
            _MD4 = Value
        End Set
    End Property

    Public Property MD5() As String
        Get
            Return _MD5
        End Get
        Set(ByVal Value As String)
            _MD5 = Value
        End Set
    End Property

    Public Property T1() As String
        Get
            Return _T1
        End Get
        Set(ByVal Value As String)
            _T1 = Value
        End Set
    End Property

    Public Property T2() As String
        Get
            Return _T2
        End Get
        Set(ByVal Value As String)
            _T2 = Value
        End Set
    End Property

    Public Property T3() As String
        Get
            Return _T3
        End Get
        Set(ByVal Value As String)
            _T3 = Value
        End Set
    End Property

    Public Property T4() As String
        Get
            Return _T4
        End Get
        Set(ByVal Value As String)
            _T4 = Value
        End Set
    End Property

    Public Property T5() As String
        Get
            Return _T5
        End Get
        Set(ByVal Value As String)
            _T5 = Value
        End Set
    End Property

    Public Property Firma() As String
        Get
            Return _Firma
        End Get
        Set(ByVal Value As String)
            _Firma = Value
        End Set
    End Property

#End Region

#Region "Funciones"
''' <summary>
''' Every column but Id is written from the fields: the database numbers the new row.
''' </summary>
Public Sub Insertar()
        ' AddNew starts a blank row, each field including _Id is assigned to its column, and a
        ' single Save stores the row. The method returns nothing, so the saved row's Id is not
        ' passed back to the caller.
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            .AddNew()
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Hora = _Hora
            .M1 = _M1
            .M2 = _M2
            .M3 = _M3
            .M4 = _M4
            .M5 = _M5
            .MD1 = _MD1
            .MD2 = _MD2
            .MD3 = _MD3
            .MD4 = _MD4
            .MD5 = _MD5
            .T1 = _T1
            .T2 = _T2
            .T3 = _T3
            .T4 = _T4
            .T5 = _T5
            .Firma = _Firma
            .Save()
        End With
    End Sub

    Public Sub Modificar(ByVal Id As Integer)
        ' The parameter selects the row to load, then every column is overwritten from the fields,
        ' Id included. Load with Cargar or set all properties first, or the columns left unset
        ' receive the fields' default values.
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Id)
            .Id = _Id
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Hora = _Hora
            .M1 = _M1
            .M2 = _M2
            .M3 = _M3
            .M4 = _M4
            .M5 = _M5
            .MD1 = _MD1
            .MD2 = _MD2
            .MD3 = _MD3
            .MD4 = _MD4
            .MD5 = _MD5
            .T1 = _T1
            .T2 = _T2
            .T3 = _T3
            .T4 = _T4
            .T5 = _T5
            .Firma = _Firma
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes one row at once by key and does not touch the queued DetallesEliminados.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loading by key brings in one row or none, so RowCount &gt; 0 tells whether a row with this
    ''' Id exists.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            .LoadByPrimaryKey(Id)
            If _DetallesControlProcesoInyeccionDAL.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns every detail row of every Consecutivo, sorted by Id ascending, as a new DataTable
    ''' built from DefaultView.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            .Query.AddOrderBy(DetallesControlProcesoInyeccionDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo() As DataTable
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            ' The method takes no parameter, so the pattern is built from this object's Id
            ' property; set Id or run Cargar first. With Id 5 the pattern is %5%, and LIKE returns
            ' rows whose Id contains 5, such as 5, 15 and 50. With Id still 0 the pattern is %0%.
            .Where.Id.Value = String.Format("%{0}%", Id)
            .Where.Id.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(DetallesControlProcesoInyeccionDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Sub Cargar(ByVal Id As Integer)
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            ' Copies each column of the row with this key into the matching field and replaces
            ' earlier values, so a following Modificar writes the same values back unless
            ' properties change in between.
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Hora = .Hora
            _M1 = .M1
            _M2 = .M2
            _M3 = .M3
            _M4 = .M4
            _M5 = .M5
            _MD1 = .MD1
            _MD2 = .MD2
            _MD3 = .MD3
            _MD4 = .MD4
            _MD5 = .MD5
            _T1 = .T1
            _T2 = .T2
            _T3 = .T3
            _T4 = .T4
            _T5 = .T5
            _Firma = .Firma
        End With
    End Sub

    ''' <summary>
    ''' Walks the queue in the order the Ids were added. Each queued Id is read into a String and
    ''' used as the Where value, and each Id gets its own data object, query and Save.
    ''' </summary>
    Public Sub Eliminar()
        Dim P_Id As String
        Dim ConexionBO As New Transacciones
        For Each P_Id In Me._DetallesEliminados
            Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
            With _DetallesControlProcesoInyeccionDAL
                .Where.Id.Value = P_Id
                .Query.AddOrderBy(DetallesControlProcesoInyeccionDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
                .Query.Load()
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Clearing after the loop stops a second call from deleting the same Ids again. If a Save
        ' throws, this line is never reached, and the whole queue stays in place, including Ids
        ' already deleted.
        Me._DetallesEliminados.Clear()
    End Sub

    ''' <summary>
    ''' Uses an exact match on Consecutivo, unlike the LIKE searches. For Consecutivo 12 only rows
    ''' holding 12 come back, not 112, ordered by Id ascending.
    ''' </summary>
    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim _DetallesControlProcesoInyeccionDAL = New DetallesControlProcesoInyeccionDAL()
        With _DetallesControlProcesoInyeccionDAL
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy(DetallesControlProcesoInyeccionDAL.ColumnNames.Id, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

#End Region
End Class
