' Wraps one detail row (Id, Consecutivo, FuentePQR, Cargo, Nombre) and moves it between its
' private fields and the CapaDatos data layer. Property setters or Cargar fill the fields, and
' Insertar or Modificar then copy them into a CapaDatos DAL object and call Save, so the fields
' must be set before either call. Each CRUD method builds its own DAL instance, so nothing loaded
' by one call is seen by another; only the fields and the pending-deletion list live on the
' object. Listings return a DataTable copied from the DAL's default view, ordered by Id ascending.
Imports System.Data.SqlClient
Public Class DetallesPeticionesQuejasReclamosBO

#Region "Atributos"
    Private _Id As Integer
    Private _Consecutivo As Integer
    Private _FuentePQR As String
    Private _Cargo As String
    Private _Nombre As String
    Private _IdEnsamblado As String
    ''' <summary>
    ''' Holds the ids passed to AgregarDetalleEliminar, and no method here deletes them. A
    ''' Collection add without a key keeps duplicates, so adding 7 twice yields two entries.
    ''' </summary>
    Private _DetallesEliminados As New Collection
#End Region

#Region "Metodos Generador"
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property

    Public Property FuentePQR() As String
        Get
            Return _FuentePQR
        End Get
        Set(ByVal value As String)
            _FuentePQR = value
        End Set
    End Property

    Public Property Cargo() As String
        Get
            Return _Cargo
        End Get
        Set(ByVal value As String)
            _Cargo = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value

        End Set
    End Property

    ''' <summary>
    ''' Read-only only for the reference: callers still get the live Collection and can add to it or
    ''' remove from it.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
#End Region

#Region "Metodos CRUD"
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub


    ''' <summary>
    ''' Adds a new row and writes Id explicitly along with the other fields, so the caller must set
    ''' Id first; nothing is returned to the caller.
    ''' </summary>
    Public Sub Insertar()
        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL
            .AddNew()

            .Id = _Id

            .Consecutivo = _Consecutivo

            .FuentePQR = _FuentePQR

            .Cargo = _Cargo

            .Nombre = _Nombre

            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose key is the argument, then overwrites every field, Id included, with the
    ''' object's values before Save, so the row is written with _Id as its Id.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)

        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL
            .LoadByPrimaryKey(Id)

            .Id = _Id

            .Consecutivo = _Consecutivo

            .FuentePQR = _FuentePQR

            .Cargo = _Cargo

            .Nombre = _Nombre

            .Save()


        End With


    End Sub

    ''' <summary>
    ''' Loads the row by key, flags it for deletion and commits in one call; the object's own fields
    ''' are left untouched.
    ''' </summary>
    Public Sub Eliminar(ByVal Id As Integer)
        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL
            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' True when LoadByPrimaryKey found a row, judged by RowCount above zero; the loaded values are
    ''' discarded.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean

        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL
            .LoadByPrimaryKey(Id)
            If (objDAL.RowCount > 0) Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL

            .Query.AddOrderBy(CapaDatos.DetallesPeticionesQuejasReclamosDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)

            ' Load runs the query built from the Where and order-by settings, joining any Where
            ' conditions with AND; with none set, every row is returned.
            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With
    End Function

    Public Function ListarPorCodigo(ByVal Consecutivo As String) As DataTable
        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL

        With objDAL
            ' The text is wrapped for a LIKE match against Id, e.g. "12" becomes "%12%", which
            ' matches any Id containing those digits, such as 112 or 120.
            .Where.Id.Value = String.Format("%{0}%", Consecutivo)
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like


            .Query.AddOrderBy(CapaDatos.DetallesPeticionesQuejasReclamosDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)

            .Query.Load("AND")
            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Copies the stored row with that Id into the fields, replacing whatever the setters held, so
    ''' a later Modificar writes these values back unless they are changed first.
    ''' </summary>
    Public Sub Cargar(ByVal Id As Integer)

        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL
            .LoadByPrimaryKey(Id)

            _Id = .Id

            _Consecutivo = .Consecutivo

            _FuentePQR = .FuentePQR

            _Cargo = .Cargo

            _Nombre = .Nombre

        End With

    End Sub

    ''' <summary>
    ''' Returns every detail row that shares one Consecutivo, ordered by Id; e.g. 5 yields the rows
    ''' whose Consecutivo equals 5.
    ''' </summary>
    Public Function CargarDetalles(ByVal Consecutivo As Integer) As DataTable
        Dim objDAL As New CapaDatos.DetallesPeticionesQuejasReclamosDAL
        With objDAL
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal

            .Query.AddOrderBy(CapaDatos.DetallesPeticionesQuejasReclamosDAL.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)

            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

#End Region

End Class
