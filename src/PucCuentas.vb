' Keeps a code and name pair and maps it onto TBLPUCCUENTAS rows through a dOOdads entity created
' anew in each method. Insertar, Modificar and Eliminar write the fields or remove a row by code.
' ValidarExistencia and CargarCuenta read single rows, and the Listar functions return sorted
' tables for searching by code, by a name fragment or by leading letters.
Imports System.Web
Imports System.Data

Public Class PucCuentas
    Private _Codigo As String
    Private _Nombre As String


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

    ''' <summary>
    ''' Both fields must be set before calling; the code becomes the row's key.
    ''' </summary>
    Public Sub Insertar()
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .AddNew()

            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Only NOMBRE is written; the code is the lookup key and is never changed here, so moving an
    ''' account to a new code takes a delete and an insert.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .LoadByPrimaryKey(Codigo)

            .NOMBRE = _Nombre

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by code, flags it deleted, and Save sends the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' RowCount stays at 0 when no row has the code, which yields False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        objCuentas.LoadByPrimaryKey(Codigo)
        If objCuentas.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns all accounts sorted by name, not by code.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Matches the text anywhere in the code: "11" becomes "%11%" and finds 1105 as well as 2110.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Same substring match as ListarPorCodigo, applied to NOMBRE and sorted by name.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Prefix match only: "Ca" becomes "Ca%", so names must start with those letters; unlike the
    ''' other lists it returns the view's underlying Table instead of a ToTable result.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Uses a Where equality query instead of LoadByPrimaryKey; both fields are then read from the
    ''' entity's current row after Load.
    ''' </summary>
    Public Sub CargarCuenta(ByVal Codigo As String)
        Dim objCuentas As New CapaDatos.TBLPUCCUENTAS
        With objCuentas
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
        End With
    End Sub

End Class
