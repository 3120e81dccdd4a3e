' Keeps a bank's data in properties and persists part of it to the TBLBANCOS table through the
' dOOdads entity of that name. Every method creates its own entity, so the properties on this
' object are the only state carried between calls. A caller fills the properties and calls
' Insertar or Modificar, or calls CargarBanco to fill them from a stored row. ValidarExistencia
' checks a code before inserting, and the Listar methods return DataTables filtered and ordered in
' different ways. Of the eleven properties, only Codigo, Nombre, CuentaContable and NumeroCuenta
' are read or written by the methods here.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports CapaDatos

Public Class Bancos

#Region "Propiedades"

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _Sucursal As String
    Public Property Sucursal() As String
        Get
            Return _Sucursal
        End Get
        Set(ByVal Value As String)
            _Sucursal = Value
        End Set
    End Property

    Private _NumeroCuenta As String
    Public Property NumeroCuenta() As String
        Get
            Return _NumeroCuenta
        End Get
        Set(ByVal Value As String)
            _NumeroCuenta = Value
        End Set
    End Property

    Private _Moneda As String
    Public Property Moneda() As String
        Get
            Return _Moneda
        End Get
        Set(ByVal Value As String)
            _Moneda = Value
        End Set
    End Property


    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property

    Private _PrimerNumeroCheque As String
    Public Property PrimerNumeroCheque() As String
        Get
            Return _PrimerNumeroCheque
        End Get
        Set(ByVal Value As String)
            _PrimerNumeroCheque = Value
        End Set
    End Property

    Private _UltimoNumeroCheque As String
    Public Property UltimoNumeroCheque() As String
        Get
            Return _UltimoNumeroCheque
        End Get
        Set(ByVal Value As String)
            _UltimoNumeroCheque = Value
        End Set
    End Property

    Private _NumeroCheque As String
    Public Property NumeroCheque() As String
        Get
            Return _NumeroCheque
        End Get
        Set(ByVal Value As String)
            _NumeroCheque = Value
        End Set
    End Property

    Private _CuatroPorMil As String
    Public Property CuatroPorMil() As String
        Get
            Return _CuatroPorMil
        End Get
        Set(ByVal Value As String)
            _CuatroPorMil = Value
        End Set
    End Property

    Private _NombreFormato As String
    Public Property NombreFormato() As String
        Get
            Return _NombreFormato
        End Get
        Set(ByVal Value As String)
            _NombreFormato = Value
        End Set
    End Property

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Adds a row with code, name, ledger account and account number. The NumeroCuenta property is
    ''' stored in the CUENTA column. The remaining properties are not copied into the row.
    ''' </summary>
    Public Sub Insertar()

        Dim dtBanco As New TBLBANCOS
        With dtBanco
            .AddNew()
            .CODIGO = Me.Codigo
            .NOMBRE = Me.Nombre
            .CUENTACONTABLE = Me.CuentaContable
            .CUENTA = Me.NumeroCuenta
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Looks the row up by the Codigo argument and overwrites name, ledger account and CUENTA. The
    ''' key itself is left as loaded.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        Dim dtBanco As New TBLBANCOS
        With dtBanco
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = Me.Nombre
            .CUENTACONTABLE = Me.CuentaContable
            .CUENTA = Me.NumeroCuenta
            .Save()
        End With

    End Sub

    Public Sub Eliminar(ByVal Codigo As String)
        Dim dtBanco As New TBLBANCOS
        With dtBanco
            ' The row is only flagged by MarkAsDeleted; Save then issues the delete.
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Returns True when the primary-key lookup brought back at least one row, otherwise False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean

        Dim dtBanco As New TBLBANCOS
        With dtBanco
            .LoadByPrimaryKey(Codigo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function

    ''' <summary>
    ''' Orders by name. The other listings order by the column they filter on.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim dtBanco As New TBLBANCOS
        With dtBanco
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim dtBanco As New TBLBANCOS
        With dtBanco
            ' Surrounding % signs make a contains match: "12" becomes "%12%", matching "012" and
            ' "120".
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim dtBanco As New TBLBANCOS
        With dtBanco
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim dtBanco As New TBLBANCOS
        With dtBanco
            ' Prefix match only: "Ba" becomes "Ba%", which matches names beginning with those
            ' letters.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' Hands back the loaded table itself, whereas the other listing methods return a fresh
            ' table built by ToTable.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Uses an equality filter on CODIGO and copies the current row's four persisted columns into
    ''' the properties. CUENTA is read back into NumeroCuenta. A null in any of them makes CStr
    ''' throw.
    ''' </summary>
    Public Sub CargarBanco(ByVal Codigo As String)
        Dim dtBanco As New TBLBANCOS
        With dtBanco
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            Me.Codigo = CStr(.CODIGO)
            Me.Nombre = CStr(.NOMBRE)
            Me.CuentaContable = CStr( .CUENTACONTABLE)
            Me.NumeroCuenta = CStr( .CUENTA)
        End With
    End Sub

#End Region

End Class
