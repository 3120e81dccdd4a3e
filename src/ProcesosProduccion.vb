''' <summary>
''' Keeps one production process record (Codigo, Nombre, Orden, Bodega) and maps it onto
''' TBLPROCESOSPRODUCCION through a new CapaDatos object per call. Codigo is the key: Insertar
''' writes it from the field, while Modificar, Eliminar and ValidarExistencia locate the row by the
''' Codigo argument. Searches return rows sorted ascending: by code for the full list and the code
''' search, and by name for the name searches. CargarProceso copies a single row into the fields.
''' </summary>
Public Class ProcesosProduccion

    Private _Codigo As String
    Private _Nombre As String
    ''' <summary>
    ''' Orden is saved exactly as given; this class makes no range or uniqueness check on it.
    ''' </summary>
    Private _Orden As Integer
    Private _Bodega As String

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

    Property Orden() As Integer
        Get
            Return _Orden
        End Get
        Set(ByVal Value As Integer)
            _Orden = Value
        End Set
    End Property

    Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property

    Sub Insertar()
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .ORDEN = _Orden
            .BODEGA = _Bodega
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Codigo is never rewritten, so only Nombre, Orden and Bodega change on the row found by the
    ''' argument.
    ''' </summary>
    Sub Modificar(ByVal Codigo As String)
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .ORDEN = _Orden
            .BODEGA = _Bodega
            .Save()
        End With
    End Sub

    Sub Eliminar(ByVal Codigo As String)
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True exactly when loading by primary key returns at least one row.
    ''' </summary>
    Function ValidarExistencia(ByVal Codigo As String) As Boolean
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .LoadByPrimaryKey(Codigo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Function ListarTodos() As DataTable
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .Query.AddOrderBy(CapaDatos.TBLPROCESOSPRODUCCION.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        With New CapaDatos.TBLPROCESOSPRODUCCION
            ' Contains match: '05' finds '05', '105' and '0501'.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPROCESOSPRODUCCION.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Function ListarPorNombre(ByVal Nombre As String) As DataTable
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPROCESOSPRODUCCION.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Prefix match only: 'Co' finds 'Corte' but not 'Acople'. Unlike the other lists, it returns
    ''' the view's underlying Table itself instead of a ToTable copy.
    ''' </summary>
    Function ListarPorLetra(ByVal Nombre As String) As DataTable
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPROCESOSPRODUCCION.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Equality filter on CODIGO. Every field, Codigo included, is overwritten with the loaded row.
    ''' </summary>
    Sub CargarProceso(ByVal Codigo As String)
        With New CapaDatos.TBLPROCESOSPRODUCCION
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Orden = .ORDEN
            _Bodega = .BODEGA
        End With
    End Sub

End Class
