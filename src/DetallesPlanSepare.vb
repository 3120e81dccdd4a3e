''' <summary>
''' Keeps one detail row (reference, description, quantity, value and tax rate under a shared
''' Numero) in private fields and copies it to or from TBLDETALLESPLANSEPARE, each method opening
''' its own new CapaDatos object. Callers fill the properties and call InsertarDetalle, or call
''' CargarDetalle to read a row into the fields and then Modificar to write them back. Deletion is
''' deferred: ids are queued with AgregarDetalleEliminar and removed together by Eliminar, which
''' then empties the queue.
''' </summary>
Public Class DetallesPlanSepare

    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Cantidad As Decimal
    Private _Valor As Decimal
    Private _TarifaIva As Decimal
    ''' <summary>
    ''' Queue of ids awaiting deletion. Duplicates are not rejected, and the ids stay queued until
    ''' Eliminar finishes its loop.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal Value As String)
            _Numero = Value
        End Set
    End Property

    Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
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

    Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

    Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal Value As Decimal)
            _TarifaIva = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the six data fields are copied into the new row; _Id is not written.
    ''' </summary>
    Sub InsertarDetalle()
        With New CapaDatos.TBLDETALLESPLANSEPARE
            .AddNew()
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .TARIFAIVA = _TarifaIva
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Exact match on NUMERO, so '12' does not return rows of '120'. The rows come ordered by ID,
    ''' and ToTable hands back a copy apart from the data-layer object.
    ''' </summary>
    Function CargarDetalles(ByVal Numero As String) As DataTable
        With New CapaDatos.TBLDETALLESPLANSEPARE
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.TBLDETALLESPLANSEPARE.ColumnNames.ID, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Sub CargarDetalle(ByVal Id As Integer)
        With New CapaDatos.TBLDETALLESPLANSEPARE
            .LoadByPrimaryKey(Id)
            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Cantidad = .CANTIDAD
            _TarifaIva = .TARIFAIVA
        End With
    End Sub

    ''' <summary>
    ''' The row is chosen by the Id argument, not by _Id, and all six data fields of that row are
    ''' overwritten with this object's current values.
    ''' </summary>
    Sub Modificar(ByVal Id As Integer)
        With New CapaDatos.TBLDETALLESPLANSEPARE
            .LoadByPrimaryKey(Id)
            .NUMERO = _Numero
            .REFERENCIA = _Referencia
            .DESCRIPCION = _Descripcion
            .VALOR = _Valor
            .CANTIDAD = _Cantidad
            .TARIFAIVA = _TarifaIva
            .Save()
        End With
    End Sub

    Sub Eliminar()
        Dim i As String
        For Each i In _DetallesEliminados
            With New CapaDatos.TBLDETALLESPLANSEPARE
                With New EntradasEspeciales
                End With
                With New Movimientos
                End With
                ' CargarDetalle replaces this object's fields with the row being deleted, so after
                ' the loop they hold the last deleted row.
                CargarDetalle(i)
                .LoadByPrimaryKey(i)
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Reached only when every delete in the loop succeeded; if a Save throws, all ids stay
        ' queued, including those already removed.
        _DetallesEliminados.Clear()

    End Sub

End Class
