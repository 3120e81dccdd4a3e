' Holds one production-order detail line in memory and moves it to and from the
' TBLDETALLESORDENESPRODUCCION table through a dOOdads entity. Callers fill the properties and
' then call InsertarDetalle to add a row, or Modificar to overwrite an existing row chosen by Id.
' CargarDetalle and CargarDetalleLinea work the other way and copy a stored row into the fields.
' CargarDetalles returns every line of one order number as a detached table. Deletions are
' deferred: AgregarDetalleEliminar queues Ids, and Eliminar later deletes them all and empties the
' queue.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class DetallesOrdenesProduccion

    ''' <summary>
    ''' Each field matches a column of the same name, and every load, insert and update method
    ''' copies the whole set in one block. Adding a column therefore means touching the field, its
    ''' property and all four copying methods.
    ''' </summary>
    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _Aumento As Decimal
    Private _TarifaIva As Decimal
    Private _Ensamblado As Integer
    Private _Anulado As Integer
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Dolares As Decimal
    Private _Factor As Decimal
    Private _Area As Decimal
    Private _Figura As String
    Private _Base As Decimal
    Private _Altura As Decimal
    Private _Peso As Decimal
    Private _PesoInterior As Decimal
    Private _Propietario As String
    Private _Subtotal As Decimal
    Private _DInt As Decimal
    Private _DExt As Decimal
    Private _Orden As Integer
    Private _SubtotalUnitario As Decimal
    Private _PesoUnitario As Decimal
    Private _Padre As Integer
    Private _Subtotalnuevo As Decimal

    ''' <summary>
    ''' Queue of row Ids waiting for deletion. It is created with the instance and kept across calls
    ''' until Eliminar empties it, so one object can collect removals over a whole editing session.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Returns the live collection rather than a copy, so anything a caller adds or removes through
    ''' it changes what Eliminar will delete.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' No key is passed to Collection.Add, so queuing the same Id twice keeps both entries and
    ''' Eliminar processes that Id twice.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        Me._DetallesEliminados.Add(Id)
    End Sub
    ''' <summary>
    ''' Only the load methods set the backing field. InsertarDetalle and Modificar never send it to
    ''' the table, so the key is never written through this object.
    ''' </summary>
    Public Property Id() As Integer
        Get

            Return _Id

        End Get
        Set(ByVal Value As Integer)

            _Id = Value

        End Set
    End Property
    Public Property Numero() As String
        Get

            Return _Numero

        End Get
        Set(ByVal Value As String)

            _Numero = Value

        End Set
    End Property
    Public Property Referencia() As String
        Get

            Return _Referencia

        End Get
        Set(ByVal Value As String)

            _Referencia = Value

        End Set
    End Property
    Public Property Descripcion() As String
        Get

            Return _Descripcion

        End Get
        Set(ByVal Value As String)

            _Descripcion = Value

        End Set
    End Property
    Public Property Valor() As Decimal
        Get

            Return _Valor

        End Get
        Set(ByVal Value As Decimal)

            _Valor = Value

        End Set
    End Property
    Public Property Cantidad() As Decimal
        Get

            Return _Cantidad

        End Get
        Set(ByVal Value As Decimal)

            _Cantidad = Value

        End Set
    End Property
    Public Property Descuento() As Decimal
        Get

            Return _Descuento

        End Get
        Set(ByVal Value As Decimal)

            _Descuento = Value

        End Set
    End Property
    Public Property Aumento() As Decimal
        Get

            Return _Aumento

        End Get
        Set(ByVal Value As Decimal)

            _Aumento = Value

        End Set
    End Property
    Public Property TarifaIva() As Decimal
        Get

            Return _TarifaIva

        End Get
        Set(ByVal Value As Decimal)

            _TarifaIva = Value

        End Set
    End Property
    Public Property Ensamblado() As Integer
        Get

            Return _Ensamblado

        End Get
        Set(ByVal Value As Integer)

            _Ensamblado = Value

        End Set
    End Property
    Public Property Anulado() As Integer
        Get

            Return _Anulado

        End Get
        Set(ByVal Value As Integer)

            _Anulado = Value

        End Set
    End Property
    Public Property Ccostos() As String
        Get

            Return _Ccostos

        End Get
        Set(ByVal Value As String)

            _Ccostos = Value

        End Set
    End Property
    Public Property UnidadMedida() As String
        Get

            Return _UnidadMedida

        End Get
        Set(ByVal Value As String)

            _UnidadMedida = Value

        End Set
    End Property
    Public Property Dolares() As Decimal
        Get

            Return _Dolares

        End Get
        Set(ByVal Value As Decimal)

            _Dolares = Value

        End Set
    End Property
    Public Property Factor() As Decimal
        Get

            Return _Factor

        End Get
        Set(ByVal Value As Decimal)

            _Factor = Value

        End Set
    End Property
    Public Property Area() As Decimal
        Get

            Return _Area

        End Get
        Set(ByVal Value As Decimal)

            _Area = Value

        End Set
    End Property
    Public Property Figura() As String
        Get

            Return _Figura

        End Get
        Set(ByVal Value As String)

            _Figura = Value

        End Set
    End Property
    Public Property Base() As Decimal
        Get

            Return _Base

        End Get
        Set(ByVal Value As Decimal)

            _Base = Value

        End Set
    End Property
    Public Property Altura() As Decimal
        Get

            Return _Altura

        End Get
        Set(ByVal Value As Decimal)

            _Altura = Value

        End Set
    End Property
    Public Property Peso() As Decimal
        Get

            Return _Peso

        End Get
        Set(ByVal Value As Decimal)

            _Peso = Value

        End Set
    End Property
    Public Property PesoInterior() As Decimal
        Get

            Return _PesoInterior

        End Get
        Set(ByVal Value As Decimal)

            _PesoInterior = Value

        End Set
    End Property
    Public Property Propietario() As String
        Get

            Return _Propietario

        End Get
        Set(ByVal Value As String)

            _Propietario = Value

        End Set
    End Property
    Public Property Subtotal() As Decimal
        Get

            Return _Subtotal

        End Get
        Set(ByVal Value As Decimal)

            _Subtotal = Value

        End Set
    End Property
    Public Property DInt() As Decimal
        Get

            Return _DInt

        End Get
        Set(ByVal Value As Decimal)

            _DInt = Value

        End Set
    End Property
    Public Property DExt() As Decimal
        Get

            Return _DExt

        End Get
        Set(ByVal Value As Decimal)

            _DExt = Value

        End Set
    End Property
    Public Property Orden() As Integer
        Get

            Return _Orden

        End Get
        Set(ByVal Value As Integer)

            _Orden = Value

        End Set
    End Property
    Public Property SubtotalUnitario() As Decimal
        Get

            Return _SubtotalUnitario

        End Get
        Set(ByVal Value As Decimal)

            _SubtotalUnitario = Value

        End Set
    End Property
    Public Property PesoUnitario() As Decimal
        Get

            Return _PesoUnitario

        End Get
        Set(ByVal Value As Decimal)

            _PesoUnitario = Value

        End Set
    End Property
    Public Property Padre() As Integer
        Get

            Return _Padre

        End Get
        Set(ByVal Value As Integer)

            _Padre = Value

        End Set
    End Property
    Public Property Subtotalnuevo() As Decimal
        Get

            Return _Subtotalnuevo

        End Get
        Set(ByVal Value As Decimal)

            _Subtotalnuevo = Value

        End Set
    End Property
    ''' <summary>
    ''' Each call starts a fresh entity, so no row state carries over between inserts. AddNew opens
    ''' a new row and every field except _Id is copied into it. _Id is not read back after Save, so
    ''' the object keeps whatever Id it held before the insert.
    ''' </summary>
    Public Sub InsertarDetalle()
        Dim op As New TBLDETALLESORDENESPRODUCCION
        With op
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Aumento = _Aumento
            .Tarifaiva = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .DOLARES = _Dolares
            .Factor = _Factor
            .Area = _Area
            .Figura = _Figura
            .Base = _Base
            .Altura = _Altura
            .Peso = _Peso
            .Pesointerior = _PesoInterior
            .Propietario = _Propietario
            .Subtotal = _Subtotal
            .Dext = _DExt
            .Dint = _DInt
            .Orden = _Orden
            .Padre = _Padre
            .Subtotalunitario = _SubtotalUnitario
            .Pesounitario = _PesoUnitario
            .Subtotalnuevo = _Subtotalnuevo
            ' The new row reaches the database only here. Until Save runs, nothing is persisted.
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The filter is on Numero alone, so the result holds every line of that order. When no line
    ''' matches, the method returns an empty table that still has the table's columns.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim op As New TBLDETALLESORDENESPRODUCCION
        With op
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            ' Sorting on the orden column returns lines in their stored sequence, for example
            ' orden values 1, 2, 3 come back in that order whatever their ids.
            .Query.AddOrderBy("orden", WhereParameter.Dir.ASC)
            .Query.Load()
            ' ToTable copies the view's rows into a new DataTable, so the caller can edit or bind
            ' the result without affecting this entity.
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Overwrites every field, _Id included, with the row found by primary key. Any values set on
    ''' the object beforehand are lost, so load first and edit afterwards.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim op As New TBLDETALLESORDENESPRODUCCION
        With op
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Descuento = .Descuento
            _Aumento = .Aumento
            _TarifaIva = .Tarifaiva
            _Ensamblado = .ENSAMBLADO
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
            _Dolares = .DOLARES
            _Factor = .Factor
            _Area = .Area
            _Figura = .Figura
            _Base = .Base
            _Altura = .Altura
            _Peso = .Peso
            _PesoInterior = .Pesointerior
            _Propietario = .Propietario
            _Subtotal = .Subtotal
            _DExt = .Dext
            _DInt = .Dint
            _Orden = .Orden
            _Padre = .Padre
            _SubtotalUnitario = .Subtotalunitario
            _PesoUnitario = .Pesounitario
            _Subtotalnuevo = .Subtotalnuevo
        End With
    End Sub
    ''' <summary>
    ''' The row is located by the Id argument, not by _Id, so the fields can be written over any
    ''' row. The usual sequence is CargarDetalle(n), change properties, then Modificar(n). Every
    ''' non-key column is replaced, so fields the caller never set are saved with whatever the
    ''' object currently holds.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim op As New TBLDETALLESORDENESPRODUCCION
        With op
            .LoadByPrimaryKey(Id)
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Aumento = _Aumento
            .Tarifaiva = _TarifaIva
            .ENSAMBLADO = _Ensamblado
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .DOLARES = _Dolares
            .Factor = _Factor
            .Area = _Area
            .Figura = _Figura
            .Base = _Base
            .Altura = _Altura
            .Peso = _Peso
            .Pesointerior = _PesoInterior
            .Propietario = _Propietario
            .Subtotal = _Subtotal
            .Dext = _DExt
            .Dint = _DInt
            .Orden = _Orden
            .Padre = _Padre
            .Subtotalunitario = _SubtotalUnitario
            .Pesounitario = _PesoUnitario
            .Padre = _Padre
            .Subtotalunitario = _SubtotalUnitario
            .Pesounitario = _PesoUnitario
            .Subtotalnuevo = _Subtotalnuevo
            ' One Save commits all the column changes above for this single row.
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Filters on both order number and reference. Results are sorted by id ascending, so when a
    ''' reference appears on several lines of the same order the fields take the first row, the one
    ''' with the lowest id. Later duplicates are never read.
    ''' </summary>
    Public Sub CargarDetalleLinea(ByVal Numero As String, ByVal Referencia As String)
        Dim op As New TBLDETALLESORDENESPRODUCCION
        With op
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load()
            ' From here the fields are copied from the entity's current row, which after Load is
            ' the first row of the sorted result.
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Aumento = .Aumento
            _Descuento = .Descuento
            _TarifaIva = .Tarifaiva
            _Ensamblado = .ENSAMBLADO
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
            _Dolares = .DOLARES
            _Factor = .Factor
            _Area = .Area
            _Figura = .Figura
            _Base = .Base
            _Altura = .Altura
            _Peso = .Peso
            _PesoInterior = .Pesointerior
            _Propietario = .Propietario
            _Subtotal = .Subtotal
            _DExt = .Dext
            _DInt = .Dint
            _Orden = .Orden
            _Padre = .Padre
            _SubtotalUnitario = .Subtotalunitario
            _PesoUnitario = .Pesounitario
            _Subtotalnuevo = .Subtotalnuevo
        End With
    End Sub
    ''' <summary>
    ''' Each queued Id gets its own entity, load, mark and save, so deleting n lines makes n
    ''' separate round trips. The loop variable is declared as String, so each stored Integer passes
    ''' through text and is turned back into a number by CInt before the key lookup.
    ''' </summary>
    Public Sub Eliminar()
        Dim id As String
        For Each id In _DetallesEliminados
            Dim op As New TBLDETALLESORDENESPRODUCCION
            With op
                .LoadByPrimaryKey(CInt(id))
                ' MarkAsDeleted only flags the loaded row. The DELETE is issued by the Save that
                ' follows.
                .MarkAsDeleted()
                .Save()
            End With
        Next


        ' The queue is emptied only after the loop finishes. If any Save throws, this line is
        ' skipped and every Id stays queued, including Ids whose rows were already deleted earlier
        ' in the loop. Emptying the queue here stops a later call from processing the same Ids
        ' again.
        Me._DetallesEliminados.Clear()
    End Sub
End Class
