''' <summary>
''' Keeps one zone's code, name and locality code and moves them to and from the TBLZONAS table
''' through the dOOdads business entity. Each method builds its own fresh TBLZONAS object, so the
''' only state shared between calls is the three fields. Insertar and Modificar read those fields,
''' so the properties must be set before calling them, while CargarZona fills them from the
''' database. The Listar functions return query results as a DataTable sorted ascending.
''' </summary>
Public Class Sucursales

    Private _Codigo As String
    Private _Nombre As String
    Private _CodLocalidad As String


    Property Codigo() As String
        Get
            Return Me._Codigo
        End Get
        Set(ByVal Value As String)
            Me._Codigo = Value
        End Set
    End Property
    Property Nombre() As String
        Get
            Return Me._Nombre
        End Get
        Set(ByVal Value As String)
            Me._Nombre = Value
        End Set
    End Property
    Property CodLocalidad() As String
        Get
            Return Me._CodLocalidad
        End Get
        Set(ByVal Value As String)
            Me._CodLocalidad = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds one new row from the three fields; Codigo must be set first, since it is the value the
    ''' other methods later look up.
    ''' </summary>
    Sub Insertar()
        Dim Bar As New CapaDatos.TBLZONAS
        With Bar
            .AddNew()
            .CODIGO = Me._Codigo
            .NOMBRE = Me._Nombre
            .CODIGOLOCALIDAD = Me._CodLocalidad
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The row is located by the argument, not by the Codigo field, and only name and locality code
    ''' are overwritten, so the code itself never changes here.
    ''' </summary>
    Sub Modificar(ByVal Codigo As String)
        Dim Bar As New CapaDatos.TBLZONAS
        With Bar
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = Me._Nombre
            .CODIGOLOCALIDAD = Me._CodLocalidad
            .Save()
        End With
    End Sub
    Sub Eliminar(ByVal Codigo As String)
        Dim Bar As New CapaDatos.TBLZONAS
        With Bar
            .LoadByPrimaryKey(Codigo)
            ' Marking alone changes nothing in the database; the following Save sends the
            ' deletion.
            .MarkAsDeleted()
            .Save()
        End With

    End Sub

    Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim Bar As New CapaDatos.TBLZONAS
        Bar.LoadByPrimaryKey(Codigo)
        ' RowCount stays zero when no row has that key, giving False.
        If Bar.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Function ListarTodos() As DataTable
        Dim Bar As New CapaDatos.TBLZONAS

        With Bar

            .Query.AddOrderBy(CapaDatos.TBLZONAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' ToTable copies the view's rows, here sorted by name, into a new DataTable.
            Return .DefaultView.ToTable()
        End With
    End Function

    Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim Bar As New CapaDatos.TBLZONAS

        With Bar
            ' Wrapping in % makes a contains match: "12" becomes "%12%" and matches codes such as
            ' "A123".
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLZONAS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim Bar As New CapaDatos.TBLZONAS

        With Bar
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLZONAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim Bar As New CapaDatos.TBLZONAS

        With Bar
            ' Only a trailing % makes this a prefix match: "B" becomes "B%", matching names that
            ' start with B.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLZONAS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' Returns the view's underlying table itself rather than a copy as the other listings
            ' do.
            Return .DefaultView.Table
        End With
    End Function
    ''' <summary>
    ''' Loads by exact code and copies only code and name from the current row; _CodLocalidad keeps
    ''' whatever value it had before.
    ''' </summary>
    Sub CargarZona(ByVal Codigo As String)
        Dim Bar As New CapaDatos.TBLZONAS
        With Bar
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
        End With
    End Sub

End Class
