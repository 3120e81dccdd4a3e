' Stores and reads the month, year, version and start year-month control values kept in the
' CapaDatos.TBLCONTROL table. Callers set the four string properties and then call Insertar or
' Modificar, or call CargarControl or CargarMesAño to fill those same fields from the table. Each
' method creates its own TBLCONTROL entity, so only the private fields carry values between calls.
Option Strict On
Option Explicit On 


Public Class ControlMes

    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Private _Mes As String
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property

    Private _Año As String
    Public Property Año() As String
        Get
            Return _Año
        End Get
        Set(ByVal Value As String)
            _Año = Value
        End Set
    End Property

    Private _Version As String
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal Value As String)
            _Version = Value
        End Set
    End Property

    Private _AñoMesComienzo As String
    Public Property AñoMesComienzo() As String
        Get
            Return _AñoMesComienzo
        End Get
        Set(ByVal Value As String)
            _AñoMesComienzo = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row from the four field values; the Id property is neither written nor refreshed
    ''' by the insert.
    ''' </summary>
    Public Sub Insertar()
        With New CapaDatos.TBLCONTROL

            .AddNew()
            .Mes = _Mes
            .Ano = _Año
            .Version = _Version
            .Anomescomienzo = _AñoMesComienzo
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' The row is picked by the Id argument, not by the Id property, and all four columns are
    ''' overwritten with the current field values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        With New CapaDatos.TBLCONTROL

            .LoadByPrimaryKey(Id)
            .Mes = _Mes
            .Ano = _Año
            .Version = _Version
            .Anomescomienzo = _AñoMesComienzo
            .Save()

        End With
    End Sub

    Public Sub Eliminar(ByVal Id As Integer)
        With New CapaDatos.TBLCONTROL

            .LoadByPrimaryKey(Id)
            .MarkAsDeleted()
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' A key that matches no row leaves RowCount at 0, which gives False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As Integer) As Boolean
        With New CapaDatos.TBLCONTROL

            .LoadByPrimaryKey(Id)

            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If

        End With
    End Function

    ''' <summary>
    ''' Sorts by id ascending and returns a DataTable copied from the default view, detached from
    ''' the entity.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        With New CapaDatos.TBLCONTROL

            .Query.AddOrderBy("id", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' No filter is set, so the whole table is loaded and the fields are copied from the current
    ''' row only; any further rows do not change the result.
    ''' </summary>
    Public Sub CargarControl()
        With New CapaDatos.TBLCONTROL

            .Query.Load()
            _Mes = .Mes
            _Año = .Ano
            _Version = .Version
            _AñoMesComienzo = .Anomescomienzo

        End With
    End Sub

    ''' <summary>
    ''' Works like CargarControl but first sets the entity's connection string, so the values can
    ''' come from a database other than the default one.
    ''' </summary>
    Public Sub CargarMesAño(ByVal Conexion As String)
        With New CapaDatos.TBLCONTROL

            .ConnectionString = Conexion
            .Query.Load()
            _Mes = .Mes
            _Año = .Ano
            _Version = .Version
            _AñoMesComienzo = .Anomescomienzo

        End With
    End Sub

End Class
