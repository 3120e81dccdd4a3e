' Keeps one detail line in private fields and copies it to and from the TBLDETALLESORDENESCOMPRAS
' entity, where lines are grouped by a shared Numero. To add a row, callers fill the properties
' and call InsertarDetalle. To overwrite a row, they call Modificar with its id. CargarDetalle and
' CargarDetalleLinea fill the fields from one stored row, and CargarDetalles returns all lines of
' one Numero as a table. Ids queued through AgregarDetalleEliminar are only deleted when Eliminar
' runs on the same instance, which then empties the queue.
Imports System
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesOrdenesCompras
    Private _Numero As String
    Private _Id As Int32
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Cantidad2 As Decimal
    Private _Cantidad3 As Decimal
    Private _Descuento As Decimal
    Private _Anulado As Int32
    Private _TarifaIva As Decimal
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Dolares As Decimal
    Private _Ensamblado As Int32
    ''' <summary>
    ''' Holds the ids of stored lines queued for deletion. Nothing leaves the database until
    ''' Eliminar runs, which deletes each queued id and then clears this collection.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Returns the field itself rather than a copy, so callers that add to or remove from it change
    ''' what Eliminar will delete.
    ''' </summary>
    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return Me._DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only queues the id, and duplicates are not filtered out, so queuing the same id twice makes
    ''' Eliminar process that row twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Int32)
        Me._DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Int32
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Int32)
            Me._Id = value
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return Me._Numero
        End Get
        Set(ByVal value As String)
            Me._Numero = value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return Me._Referencia
        End Get
        Set(ByVal value As String)
            Me._Referencia = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal value As String)
            Me._Descripcion = value
        End Set
    End Property
    Public Property Valor() As Decimal
        Get
            Return Me._Valor
        End Get
        Set(ByVal value As Decimal)
            Me._Valor = value
        End Set
    End Property
    Public Property Cantidad() As Decimal
        Get
            Return Me._Cantidad
        End Get
        Set(ByVal value As Decimal)
            Me._Cantidad = value
        End Set
    End Property
    Public Property Cantidad2() As Decimal
        Get
            Return Me._Cantidad2
        End Get
        Set(ByVal value As Decimal)
            Me._Cantidad2 = value
        End Set
    End Property
    Public Property Cantidad3() As Decimal
        Get
            Return Me._Cantidad3
        End Get
        Set(ByVal value As Decimal)
            Me._Cantidad3 = value
        End Set
    End Property
    Public Property Descuento() As Decimal
        Get
            Return Me._Descuento
        End Get
        Set(ByVal value As Decimal)
            Me._Descuento = value
        End Set
    End Property

    Public Property TarifaIva() As Decimal
        Get
            Return Me._TarifaIva
        End Get
        Set(ByVal value As Decimal)
            Me._TarifaIva = value
        End Set
    End Property

    Public Property Dolares() As Decimal
        Get
            Return Me._Dolares
        End Get
        Set(ByVal value As Decimal)
            Me._Dolares = value
        End Set
    End Property

    Public Property Ensamblado() As Int32
        Get
            Return Me._Ensamblado
        End Get
        Set(ByVal value As Int32)
            Me._Ensamblado = value
        End Set
    End Property

    Public Property Anulado() As Int32
        Get
            Return Me._Anulado
        End Get
        Set(ByVal value As Int32)
            Me._Anulado = value
        End Set
    End Property
    Public Property Ccostos() As String
        Get
            Return Me._Ccostos
        End Get
        Set(ByVal value As String)
            Me._Ccostos = value
        End Set
    End Property

    Public Property UnidadMedida() As String
        Get
            Return Me._UnidadMedida
        End Get
        Set(ByVal value As String)
            Me._UnidadMedida = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row from the current fields and saves it at once. Cantidad2 and Cantidad3 are
    ''' always written as 0, whatever the properties hold. Id is neither written to the row nor
    ''' updated in this object.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim Detalle As New TBLDETALLESORDENESCOMPRAS
        With Detalle
            .AddNew()
            .Numero = Me._Numero
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Valor = Me._Valor
            .Cantidad = Me._Cantidad
            .Cantidad2 = 0
            .Cantidad3 = 0
            .Descuento = Me._Descuento
            .Tarifaiva = Me._TarifaIva
            .ENSAMBLADO = Me._Ensamblado
            .Anulado = Me._Anulado
            .DOLARES = Me._Dolares
            .Ccostos = Me._Ccostos
            .UNIDADMEDIDA = Me._UnidadMedida
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' Returns the lines whose Numero equals the argument, sorted by ascending id. ToTable builds a
    ''' new DataTable, so edits to the result do not reach the entity.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable

        Dim Entidad As New TBLDETALLESORDENESCOMPRAS
        With Entidad
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With

    End Function

    ''' <summary>
    ''' Overwrites every field, Cantidad2 and Cantidad3 included, with the row whose primary key is
    ''' Id. The deletion queue is left as it was.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim Linea As New TBLDETALLESORDENESCOMPRAS
        With Linea
            .LoadByPrimaryKey(Id)
            Me._Id = .Id
            Me._Numero = .Numero
            Me._Referencia = .Referencia
            Me._Descripcion = .Descripcion
            Me._Valor = .Valor
            Me._Cantidad = .Cantidad
            Me._Descuento = .Descuento
            Me._TarifaIva = .Tarifaiva
            Me._Cantidad2 = .Cantidad2
            Me._Cantidad3 = .Cantidad3
            Me._Ensamblado = .ENSAMBLADO
            Me._Anulado = .Anulado
            Me._Dolares = .DOLARES
            Me._Ccostos = .Ccostos
            Me._UnidadMedida = .UNIDADMEDIDA
        End With
    End Sub

    ''' <summary>
    ''' Filters on both Numero and Referencia. When several lines match, the ascending id sort makes
    ''' the lowest id the current row, and that row is the one copied. For example, ids 7 and 12
    ''' with the same Numero and Referencia load id 7.
    ''' </summary>
    Public Sub CargarDetalleLinea(ByVal Numero As String, ByVal Referencia As String)
        Dim Linea As New TBLDETALLESORDENESCOMPRAS
        With Linea
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal

            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = WhereParameter.Operand.Equal

            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
            Me._Id = .Id
            Me._Numero = .Numero
            Me._Referencia = .Referencia
            Me._Descripcion = .Descripcion
            Me._Valor = .Valor
            Me._Cantidad = .Cantidad
            Me._Descuento = .Descuento
            Me._TarifaIva = .Tarifaiva
            Me._Cantidad2 = .Cantidad2
            Me._Cantidad3 = .Cantidad3
            Me._Ensamblado = .ENSAMBLADO
            Me._Anulado = .Anulado
            Me._Dolares = .DOLARES
            Me._Ccostos = .Ccostos
            Me._UnidadMedida = .UNIDADMEDIDA
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by the Id argument, overwrites it with this object's fields and saves. The Id
    ''' property is not consulted, so the argument alone decides which row changes.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim Entidad As New TBLDETALLESORDENESCOMPRAS
        With Entidad
            .LoadByPrimaryKey(Id)
            .Numero = Me._Numero
            .Referencia = Me._Referencia
            .Descripcion = Me._Descripcion
            .Valor = Me._Valor
            .Cantidad = Me._Cantidad
            .Descuento = Me._Descuento
            .Tarifaiva = Me._TarifaIva
            ' Cantidad2 and Cantidad3 are assigned from the loaded row itself. The stored values
            ' therefore stay as they were, and this object's Cantidad2 and Cantidad3 are not
            ' written.
            .Cantidad2 = .Cantidad2
            .Cantidad3 = .Cantidad3
            .ENSAMBLADO = Me._Ensamblado
            .Anulado = Me._Anulado
            .DOLARES = Me._Dolares
            .Ccostos = Me._Ccostos
            .UNIDADMEDIDA = Me._UnidadMedida
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes each queued row with its own entity, MarkAsDeleted and Save. The Int32 ids come out
    ''' of the Collection into a String loop variable, and CInt turns them back into the key.
    ''' </summary>
    Public Sub Eliminar()
        Dim Valor As String
        For Each Valor In Me._DetallesEliminados
            Dim Entidad As New TBLDETALLESORDENESCOMPRAS
            With Entidad
                .LoadByPrimaryKey(CInt(Valor))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Runs only after every queued row has been saved. If a Save throws, the queue keeps all
        ' its ids, including rows already deleted.
        Me._DetallesEliminados.Clear()
    End Sub

End Class
