' Moves a Codigo/Nombre row between two private fields and the TiposCausasDAL object from
' CapaDatos, with the same method set as the other type tables. Each call builds a new DAL object.
' The properties feed Insertar and Modificar, and CargarCausa fills them back from a stored row.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class TiposCausasBO


#Region "Variables"
    Private _Codigo As String
    Private _Nombre As String
#End Region

#Region "Propiedades"
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

#End Region

#Region "Métodos CRUD"
    Public Sub Insertar()
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .AddNew()
            .Codigo = _Codigo
            .Nombre = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The Codigo argument picks the row and stays its key; only Nombre is updated from the field.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .LoadByPrimaryKey(Codigo)
            .Nombre = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The order is load, mark, then Save: marking needs a loaded row, and only Save sends the
    ''' delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .LoadByPrimaryKey(Codigo)
            ' A found key yields RowCount above zero and True; otherwise the result is False.
            If oTiposCausasDAL.RowCount > 0 Then
                Return True
            Else : Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .Query.AddOrderBy("Codigo", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            ' Wildcards on both sides make this a contains match, so "C" returns every code
            ' holding a C, ordered by Codigo.
            .Where.Codigo.Value = String.Format("%{0}%", Codigo)
            .Where.Codigo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("Codigo", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .Where.Nombre.Value = String.Format("%{0}%", Nombre)
            .Where.Nombre.Operator = WhereParameter.Operand.Like
            ' Limits the result to 1000 rows after ordering by Nombre, so longer match lists are
            ' cut at the 1000th name.
            .Query.Top = 1000
            .Query.AddOrderBy("Nombre", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    Public Sub CargarCausa(ByVal Codigo As String)
        Dim oTiposCausasDAL As New TiposCausasDAL
        With oTiposCausasDAL
            .LoadByPrimaryKey(Codigo)
            _Codigo = .Codigo
            _Nombre = .Nombre
            ' Save runs on the just-loaded object after the fields are copied; no column was
            ' changed beforehand.
            .Save()
        End With
    End Sub


#End Region

End Class
