''' <summary>
''' Maps a two-field record, Codigo and Nombre, onto TBLPUCCLASES, creating a new CapaDatos object
''' for each operation. Callers set the properties before Insertar or Modificar, while CargarClase
''' fills them from the row with the given code. The list functions return all rows, rows whose code
''' contains the text, rows whose name contains it, or rows whose name starts with it.
''' </summary>
Public Class PucClases

    Private _Codigo As String
    Private _Nombre As String

    Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Sub Insertar()
        With New CapaDatos.TBLPUCCLASES
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Only NOMBRE is updated; the code in the argument selects the row and stays unchanged.
    ''' </summary>
    Sub Modificar(ByVal Codigo As String)
        With New CapaDatos.TBLPUCCLASES
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .Save()
        End With
    End Sub

    Sub Eliminar(ByVal Codigo As String)
        With New CapaDatos.TBLPUCCLASES
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when loading by primary key yields at least one row, and False otherwise.
    ''' </summary>
    Function ValidarExistencia(ByVal Codigo As String) As Boolean
        With New CapaDatos.TBLPUCCLASES
            .LoadByPrimaryKey(Codigo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Sorted by NOMBRE, unlike the code search, which sorts by CODIGO.
    ''' </summary>
    Function ListarTodos() As DataTable
        With New CapaDatos.TBLPUCCLASES
            .Query.AddOrderBy(CapaDatos.TBLPUCCLASES.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        With New CapaDatos.TBLPUCCLASES
            ' Contains match for LIKE: '1' finds '1', '11' and '21'.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPUCCLASES.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Function ListarPorNombre(ByVal Nombre As String) As DataTable
        With New CapaDatos.TBLPUCCLASES
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPUCCLASES.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Prefix LIKE: 'Ac' matches 'Activo' but not 'Pasivo'. It returns the view's underlying Table
    ''' rather than a separate copy.
    ''' </summary>
    Function ListarPorLetra(ByVal Nombre As String) As DataTable
        With New CapaDatos.TBLPUCCLASES
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPUCCLASES.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Equality filter on CODIGO; both fields are replaced by the loaded row's values.
    ''' </summary>
    Sub CargarClase(ByVal Codigo As String)
        With New CapaDatos.TBLPUCCLASES
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
        End With
    End Sub

End Class
