' Moves one record keyed by the integer Consecutivo between four private fields and the
' RegistroProductoNoConformeDAL object from CapaDatos. Callers fill the properties and then call
' Insertar or Modificar, which copy every field onto a new DAL instance and Save. Cargar goes the
' other way, filling the fields from a stored row. Each method builds its own DAL object, so the
' fields are the only state kept between calls.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class RegistroProductoNoConformeBO


#Region "Variables"
    Private _Consecutivo As Integer
    Private _Fecha As DateTime
    Private _Reviso As String
    Private _Aprobo As String
#End Region

#Region "Propiedades"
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

    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal Value As String)
            _Reviso = Value
        End Set
    End Property

    Public Property Aprobo() As String
        Get
            Return _Aprobo
        End Get
        Set(ByVal Value As String)
            _Aprobo = Value
        End Set
    End Property

#End Region

#Region "Métodos CRUD"
    ''' <summary>
    ''' Adds a row from the fields and returns Consecutivo as read back from the DAL after Save, so
    ''' the caller gets the value the data layer holds rather than _Consecutivo.
    ''' </summary>
    Public Function Insertar() As Integer
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .AddNew()
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' The argument only locates the row; all four columns, key included, are then overwritten, so
    ''' if _Consecutivo is 5 and the argument is 3, row 3 is saved with key 5.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Consecutivo)
            .Consecutivo = _Consecutivo
            .Fecha = _Fecha
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Consecutivo)
            ' RowCount above zero means the key lookup found a row; a missing key returns False.
            If oRegistroProductoNoConformeDAL.RowCount > 0 Then
                Return True
            Else : Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .Query.AddOrderBy("Consecutivo", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' The integer goes to the Like filter with no % wildcards, so it matches the stored value as a
    ''' whole rather than as a substring, unlike the string lookups in the other classes.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("Consecutivo", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim oRegistroProductoNoConformeDAL As New RegistroProductoNoConformeDAL
        With oRegistroProductoNoConformeDAL
            .LoadByPrimaryKey(Consecutivo)
            _Consecutivo = .Consecutivo
            _Fecha = .Fecha
            _Reviso = .Reviso
            _Aprobo = .Aprobo
        End With
    End Sub


#End Region

End Class
