' Holds a code, a name and a decimal percentage and moves them between private fields and a
' TBLFIGURAS data object, using Codigo as a string key. Insertar writes all three values,
' Modificar leaves the code alone and rewrites the other two, and CargarFigura fills the fields
' from a stored row. Searches filter with LIKE on the code or the name, either as a substring or,
' in ListarPorLetra, as a prefix.
Imports Microsoft.VisualBasic
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class Figuras

#Region "Propiedades"
    Private _Codigo As String
    Private _Nombre As String
    Private _Porcentaje As Decimal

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

    Public Property Porcentaje() As Decimal
        Get
            Return _Porcentaje
        End Get
        Set(ByVal value As Decimal)
            _Porcentaje = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Codigo is written along with the other two values, so the new row's key is whatever the
    ''' caller set.
    ''' </summary>
    Public Sub Insertar()
        Dim f As New TBLFIGURAS()
        With f
            .AddNew()
            .CODIGO = Me._Codigo
            .NOMBRE = Me._Nombre
            .PORCENTAJE = Me._Porcentaje
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Only NOMBRE and PORCENTAJE are rewritten. The row is found by the argument, and the Codigo
    ''' property is ignored.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim f As New TBLFIGURAS()
        With f
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = Me._Nombre
            .PORCENTAJE = Me._Porcentaje
            .Save()
        End With
    End Sub
    Public Sub Eliminar(ByVal Codigo As String)
        Dim f As New TBLFIGURAS()
        With f
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim f As New TBLFIGURAS()
        With f
            .LoadByPrimaryKey(Codigo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim f As New TBLFIGURAS()
        With f
            .Query.AddOrderBy(TBLFIGURAS.ColumnNames.CODIGO)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim f As New TBLFIGURAS()
        With f
            ' Matches the code as a substring, so "A1" becomes %A1% and matches codes such as A10
            ' or BA1.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLFIGURAS.ColumnNames.CODIGO)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim f As New TBLFIGURAS()
        With f
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            ' Name searches sort by NOMBRE, while ListarTodos and ListarPorCodigo sort by CODIGO.
            .Query.AddOrderBy(TBLFIGURAS.ColumnNames.NOMBRE)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim f As New TBLFIGURAS()
        With f
            ' Matches a prefix only, so "Ca" becomes Ca% and returns only names that start with
            ' Ca.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLFIGURAS.ColumnNames.NOMBRE)
            .Query.Load()
            ' Returns the view's own table rather than a copy made with ToTable, so the result
            ' stays tied to this TBLFIGURAS instance's data.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Loads through an Equal filter and Query.Load instead of LoadByPrimaryKey, then reads the
    ''' columns of the row the object is positioned on after loading.
    ''' </summary>
    Public Sub CargarFigura(ByVal Codigo As String)
        Dim f As New TBLFIGURAS()
        With f
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load()
            Me._Codigo = f.CODIGO
            Me._Nombre = f.NOMBRE
            Me._Porcentaje = f.PORCENTAJE
        End With
    End Sub

End Class
