' Holds one record of six values and moves it between private fields and a
' CaracteristicasPolicarbonatoDAL data object. Callers set the properties before Insertar or
' Modificar, or call Cargar to fill them from a stored row. Each method creates its own DAL
' instance, so only the private fields persist between calls. Writes never touch the key column,
' and lists are filtered with LIKE on the key or on Descripcion, sorted by Consecutivo.
Imports Microsoft.VisualBasic
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class CaracteristicasPolicarbonatoBO

#Region "Propiedades"
    ''' <summary>
    ''' Cargar fills Consecutivo, but Insertar and Modificar never write it, so setting it has no
    ''' effect on what is saved.
    ''' </summary>
    Private _Consecutivo As Int32
    Private _Fecha As DateTime
    Private _Referencia As String
    Private _Descripcion As String
    Private _Elemento As String
    Private _Caracteristica As String

    Public Property Consecutivo() As Int32
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Int32)
            _Consecutivo = value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal value As DateTime)
            _Fecha = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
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

    Public Property Elemento() As String
        Get
            Return _Elemento
        End Get
        Set(ByVal value As String)
            _Elemento = value
        End Set
    End Property

    Public Property Caracteristica() As String
        Get
            Return _Caracteristica
        End Get
        Set(ByVal value As String)
            _Caracteristica = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Adds a row with the five non-key fields. Consecutivo is not assigned, so the new row's key
    ''' does not come from this object.
    ''' </summary>
    Public Sub Insertar()
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            .AddNew()
            .Fecha = _Fecha
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Elemento = _Elemento
            .Caracteristica = _Caracteristica

            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The row is found by the argument, and only the five non-key columns are overwritten, so the
    ''' stored key cannot change here.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            .Fecha = _Fecha
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Elemento = _Elemento
            .Caracteristica = _Caracteristica

            .Save()
        End With
    End Sub
    ''' <summary>
    ''' MarkAsDeleted only flags the loaded row, and Save performs the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' One or more loaded rows gives True, and none gives False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            ' No filter is set, so every row is returned, ordered by Consecutivo.
            .Query.AddOrderBy(CaracteristicasPolicarbonatoDAL.ColumnNames.Consecutivo)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Conseutivo As Integer) As DataTable
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            ' The Conseutivo parameter feeds a %n% LIKE pattern, for example 5 gives %5%, which
            ' matches 5, 15, 50 and similar keys.
            .Where.Consecutivo.Value = String.Format("%{0}%", Conseutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(CaracteristicasPolicarbonatoDAL.ColumnNames.Consecutivo)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorNombre(ByVal Descripcion As String) As DataTable
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            ' Wildcards sit on both sides of the text. An empty string gives %%, which matches
            ' every row whose description is not null.
            .Where.Descripcion.Value = String.Format("%{0}%", Descripcion)
            .Where.Descripcion.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(CaracteristicasPolicarbonatoDAL.ColumnNames.Consecutivo)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Fills all six fields, _Consecutivo included, from the row with this key. This is the only
    ''' method that sets _Consecutivo from storage.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim c As New CaracteristicasPolicarbonatoDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            Me._Consecutivo = .Consecutivo
            Me._Fecha = .Fecha
            Me._Referencia = .Referencia
            Me._Descripcion = .Descripcion
            Me._Elemento = .Elemento
            Me._Caracteristica = .Caracteristica
        End With
    End Sub

End Class
