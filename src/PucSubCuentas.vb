' Maps an account record with a code, a name and three further code fields onto TBLPUCSUBCUENTAS
' rows, using a fresh dOOdads entity in each method. The Nombre property is stored in the
' DENOMINACION column, and Clase, Grupo and Cuenta are kept as plain strings next to the code.
' Callers set the properties before Insertar or Modificar, or call CargarSubCuenta to fill them
' from the database; the Listar functions return tables for lookups by code or by name text.
Imports System.Web
Imports System.Data

Public Class PucSubCuentas
    Private _Codigo As String
    Private _Nombre As String
    ''' <summary>
    ''' Clase, Grupo and Cuenta are stored as given; none of the shown methods checks them against
    ''' any other table.
    ''' </summary>
    Private _Clase As String
    Private _Grupo As String
    Private _Cuenta As String

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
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

    Public Property Clase() As String
        Get
            Return _Clase
        End Get
        Set(ByVal value As String)
            _Clase = value
        End Set
    End Property

    Public Property Grupo() As String
        Get
            Return _Grupo
        End Get
        Set(ByVal value As String)
            _Grupo = value
        End Set
    End Property

    Public Property Cuenta() As String
        Get
            Return _Cuenta
        End Get
        Set(ByVal value As String)
            _Cuenta = value
        End Set
    End Property


    ''' <summary>
    ''' Writes all five fields into a new row, with Nombre going to DENOMINACION.
    ''' </summary>
    Public Sub Insertar()
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .AddNew()

            .CODIGO = _Codigo
            .DENOMINACION = _Nombre
            .CLASE = _Clase
            .GRUPO = _Grupo
            .CUENTA = _Cuenta
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Updates every column except CODIGO for the row found by the given code, so the key stays
    ''' fixed while the name and the three code fields are replaced.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .LoadByPrimaryKey(Codigo)

            .DENOMINACION = _Nombre
            .CLASE = _Clase
            .GRUPO = _Grupo
            .CUENTA = _Cuenta

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads by code, marks the row deleted, and Save carries the delete out.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' False when the primary key lookup loads no rows.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        objSubCuentas.LoadByPrimaryKey(Codigo)
        If objSubCuentas.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' All rows ordered by DENOMINACION, the column that holds the name.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .Query.AddOrderBy("DENOMINACION", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Substring search on the code: "13" becomes "%13%", so it matches 1305 as well as 2135.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Substring search on DENOMINACION, but the result is ordered by CODIGO rather than by name.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .Where.DENOMINACION.Value = String.Format("%{0}%", Nombre)
            .Where.DENOMINACION.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Filters with the same "%text%" pattern on DENOMINACION as ListarPorNombre, so it matches the
    ''' text anywhere in the name; it returns the view's underlying Table instead of a ToTable
    ''' result.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim objSubCuentas As New CapaDatos.TBLPUCSUBCUENTAS
        With objSubCuentas
            .Where.DENOMINACION.Value = String.Format("%{0}%", Nombre)
            .Where.DENOMINACION.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Uses an equality filter on CODIGO, then copies the five columns of the loaded row into the
    ''' fields, taking DENOMINACION as the name.
    ''' </summary>
    Public Sub CargarSubCuenta(ByVal Codigo As String)
        Dim objsubcuenta As New CapaDatos.TBLPUCSUBCUENTAS
        With objsubcuenta
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .DENOMINACION
            _Clase = .CLASE
            _Grupo = .GRUPO
            _Cuenta = .CUENTA
        End With
    End Sub

End Class
