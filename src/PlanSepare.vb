''' <summary>
''' Holds one header record (Numero, Fecha, Nit, Bodega and four amounts) and reads or writes it in
''' TBLPLANSEPARE through a new CapaDatos object per call. Numero is the primary key: Modificar,
''' Eliminar and ValidarExistencia locate the row by the Numero argument, while Insertar takes it
''' from the field. The listing functions return copies sorted ascending, either of all rows or of
''' rows whose Numero or Nit contains the given text. No amount is computed here; every amount is
''' stored exactly as the caller set it.
''' </summary>
Public Class PlanSepare

    Private _Numero As String
    Private _Fecha As DateTime
    Private _Nit As String
    Private _Bodega As String
    ''' <summary>
    ''' Valor, Iva and Total are independent fields. Nothing keeps Total equal to Valor plus Iva, so
    ''' Valor 100, Iva 19 and Total 0 are saved as given.
    ''' </summary>
    Private _Valor As Decimal
    Private _Iva As Decimal
    Private _Total As Decimal
    Private _TotalAbonado As Decimal

    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Value As String)
            _Nit = Value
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

    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Property Iva() As Decimal
        Get
            Return _Iva
        End Get
        Set(ByVal Value As Decimal)
            _Iva = Value
        End Set
    End Property

    Property Total() As Decimal
        Get
            Return _Total
        End Get
        Set(ByVal Value As Decimal)
            _Total = Value
        End Set
    End Property

    Property TotalAbonado() As Decimal
        Get
            Return _TotalAbonado
        End Get
        Set(ByVal Value As Decimal)
            _TotalAbonado = Value
        End Set
    End Property


    Sub Insertar()
        With New CapaDatos.TBLPLANSEPARE
            .AddNew()
            .Numero = _Numero
            .Fecha = _Fecha
            .Nit = _Nit
            .Bodega = _Bodega
            .Valor = _Valor
            .Total = _Total
            .Iva = _Iva
            .TotalAbonado = _TotalAbonado
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Numero only selects the row and is never written, so changing a record's number takes
    ''' Eliminar followed by Insertar.
    ''' </summary>
    Sub Modificar(ByVal Numero As String)
        With New CapaDatos.TBLPLANSEPARE
            .LoadByPrimaryKey(Numero)
            .Fecha = _Fecha
            .Nit = _Nit
            .Bodega = _Bodega
            .Valor = _Valor
            .Total = _Total
            .Iva = _Iva
            .TotalAbonado = _TotalAbonado
            .Save()
        End With
    End Sub

    Sub Eliminar(ByVal Numero As String)
        With New CapaDatos.TBLPLANSEPARE
            .LoadByPrimaryKey(Numero)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True exactly when the primary-key load brings back at least one row.
    ''' </summary>
    Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New CapaDatos.TBLPLANSEPARE
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Function ListarTodos() As DataTable
        With New CapaDatos.TBLPLANSEPARE
            .Query.AddOrderBy(CapaDatos.TBLPLANSEPARE.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Function ListarPorCodigo(ByVal Numero As String) As DataTable
        With New CapaDatos.TBLPLANSEPARE
            ' The text is wrapped in % on both sides for LIKE, so '12' matches '12', '012' and
            ' 'A123'.
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPLANSEPARE.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Filters on the Nit column with the same contains-style LIKE and sorts by Nit.
    ''' </summary>
    Function ListarPorNombre(ByVal Nit As String) As DataTable
        With New CapaDatos.TBLPLANSEPARE
            .Where.Nit.Value = String.Format("%{0}%", Nit)
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLPLANSEPARE.ColumnNames.Nit, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Loads through an equality filter rather than LoadByPrimaryKey. Every field, _Numero
    ''' included, is then replaced by the loaded row's values.
    ''' </summary>
    Sub CargarPlanSepare(ByVal Numero As String)
        With New CapaDatos.TBLPLANSEPARE
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Numero = .Numero
            _Fecha = .Fecha
            _Nit = .Nit
            _Bodega = .Bodega
            _Iva = .Iva
            _Valor = .Valor
            _Total = .Total
            _TotalAbonado = .TotalAbonado
        End With
    End Sub

End Class
