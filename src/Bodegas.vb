' Reads and writes rows of TBLBODEGAS through the CapaDatos data class. The three private fields
' hold one row's values: callers set them through the properties before Insertar or Modificar, or
' fill them with CargarBodega. Each method builds its own TBLBODEGAS instance, so the fields are
' the only state shared between calls. The listing functions return DataTable results sorted by
' code or by name.
Imports System.Data
Imports CapaDatos

Public Class Bodegas

    Private _Codigo As String
    Private _Nombre As String
    Private _CuentaContable As String
    Sub New()
    End Sub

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
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal value As String)
            _CuentaContable = value
        End Set
    End Property
    ''' <summary>
    ''' Creates a row from the current field values, so set Codigo, Nombre and CuentaContable first.
    ''' AddNew must run before the assignments so they land on the new row, and nothing is stored
    ''' until Save.
    ''' </summary>
    Public Sub Insertar()

        Dim Insertar As New TBLBODEGAS

        With Insertar
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .CUENTACONTABLE = _CuentaContable
            .Save()
        End With


    End Sub

    ''' <summary>
    ''' Only NOMBRE and CUENTACONTABLE are overwritten on the row found by key. CODIGO and the
    ''' _Codigo field are not written, so this cannot change a row's key.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        Dim Modificar As New TBLBODEGAS

        With Modificar
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .CUENTACONTABLE = _CuentaContable
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' MarkAsDeleted only flags the loaded row; Save carries out the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)

        Dim Eliminar As New TBLBODEGAS

        With Eliminar
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' A key lookup returns either the matching row or nothing, so RowCount above 0 means the code
    ''' exists.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean

        Dim Bodegas As New TBLBODEGAS
        Bodegas.LoadByPrimaryKey(Codigo)


        If Bodegas.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function ListarTodos() As DataTable

        Dim Tabla As New TBLBODEGAS

        With Tabla
            .Query.AddOrderBy(TBLBODEGAS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With


    End Function
    ''' <summary>
    ''' Substring match: both ends are wrapped in %, so Codigo "01" becomes "%01%" and matches "010"
    ''' and "A01" alike.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable

        Dim Tabla As New TBLBODEGAS

        With Tabla
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLBODEGAS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim Tabla As New TBLBODEGAS

        With Tabla
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLBODEGAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    ''' <summary>
    ''' Prefix match: only the trailing % is added, so "Al" becomes "Al%" and finds names beginning
    ''' with those letters.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable

        Dim Tabla As New TBLBODEGAS

        With Tabla
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLBODEGAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.Table

        End With

    End Function
    ''' <summary>
    ''' Filters on exact CODIGO equality and copies the loaded columns into the fields, so the
    ''' properties then reflect the stored row.
    ''' </summary>
    Public Sub CargarBodega(ByVal Codigo As String)

        Dim Tabla As New TBLBODEGAS

        With Tabla
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = Tabla.CODIGO
            _Nombre = Tabla.NOMBRE
            _CuentaContable = Tabla.CUENTACONTABLE
        End With

    End Sub
End Class
