' Holds the five values of one record keyed by Consecutivo and moves them to and from
' VerificacionConductorEstañadoDAL, with a new data-access object in each method. Insertar saves a
' new row and returns its key. Cargar, Modificar, Eliminar and ValidarExistencia each work on one
' row chosen by that key, while ListarTodos and ListarPorCodigo return DataTables in ascending key
' order. The fields are the only state, so loading a record with Cargar before changing it with
' Modificar keeps values the caller did not touch.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class VerificacionConductorEstañadoBO
Private _Consecutivo As Integer
Private _Fecha As DateTime
Private _Reviso As String
Private _Aprobo As String
Private _MuestraVerificar As String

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

Public Property MuestraVerificar() As String
    Get
        Return _MuestraVerificar
    End Get
    Set(ByVal Value As String)
        _MuestraVerificar = Value
    End Set
End Property

''' <summary>
''' Consecutivo is read from the entity after Save. The caller therefore gets the number the
''' database assigned, not the value the field held before the insert.
''' </summary>
Public Function Insertar() As Integer
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .AddNew()
        .Consecutivo = _Consecutivo
        .Fecha = _Fecha
        .Reviso = _Reviso
        .Aprobo = _Aprobo
        .MuestraVerificar = _MuestraVerificar
        .Save()
        Return .Consecutivo
    End With
End Function

''' <summary>
''' The argument picks the stored row. The field is assigned to Consecutivo too, but the key,
''' numbered by the database, never changes.
''' </summary>
Public Sub Modificar(ByVal Consecutivo As Integer)
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .LoadByPrimaryKey(Consecutivo)
        .Consecutivo = _Consecutivo
        .Fecha = _Fecha
        .Reviso = _Reviso
        .Aprobo = _Aprobo
        .MuestraVerificar = _MuestraVerificar
        .Save()
    End With
End Sub

''' <summary>
''' Removes the row at once by key, with no pending list.
''' </summary>
Public Sub Eliminar(ByVal Consecutivo As Integer)
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .LoadByPrimaryKey(Consecutivo)
        .MarkAsDeleted()
        .Save()
    End With
End Sub

''' <summary>
''' True only when the key load returns a row. For example, a Consecutivo never inserted gives
''' RowCount 0 and therefore False.
''' </summary>
Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .LoadByPrimaryKey(Consecutivo)
    End With
    If oVerificacionConductorEstañadoDAL.RowCount > 0 Then
        Return True
    Else
        Return False
    End If
End Function

Public Function ListarTodos() As DataTable
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .Query.AddOrderBy("Consecutivo", WhereParameter.Dir.ASC)
        .Query.Load()
        Return .DefaultView.ToTable()
    End With
End Function

''' <summary>
''' Matches by containment rather than equality: 12 becomes "%12%" and returns 12, 112 and 120, in
''' ascending order. Use Cargar or ValidarExistencia for an exact key.
''' </summary>
Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
        .Where.Consecutivo.Operator = WhereParameter.Operand.Like
        .Query.AddOrderBy("Consecutivo", WhereParameter.Dir.ASC)
        .Query.Load()
        Return .DefaultView.ToTable()
    End With
End Function

''' <summary>
''' Copies the stored values into the fields, including the key, so a following Modificar writes
''' back the same values plus any edits.
''' </summary>
Public Sub Cargar(ByVal Consecutivo As Integer)
    Dim oVerificacionConductorEstañadoDAL As New VerificacionConductorEstañadoDAL
    With oVerificacionConductorEstañadoDAL
        .LoadByPrimaryKey(Consecutivo)
        _Consecutivo = .Consecutivo
        _Fecha = .Fecha
        _Reviso = .Reviso
        _Aprobo = .Aprobo
        _MuestraVerificar = .MuestraVerificar
    End With
End Sub

End Class
