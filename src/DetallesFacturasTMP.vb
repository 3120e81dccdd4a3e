''' <summary>
''' Keeps one temporary detail line in private fields exposed as properties, and copies those values
''' to and from rows of the TBLDETALLESFACTURASTMP data object. InsertarDetalle adds a new row from
''' the fields. Modificar finds a row by number, reference and division and overwrites it from the
''' fields. CargarDetalle copies a matched row back into the fields, and CargarDetalles returns
''' every row for a number as a DataTable. Eliminar deletes the rows whose IDs were queued through
''' AgregarDetalleEliminar, then empties the queue. EliminarLinea and EliminarTodos delete rows by
''' key or by number. Every method that writes runs inside a Transacciones object, cancels it on any
''' exception and rethrows.
''' </summary>
Public Class DetallesFacturasTMP

    Private _Id As Integer
    Private _Numero As String
    Private _Referencia As String
    Private _Descripcion As String
    Private _Valor As Decimal
    Private _Cantidad As Decimal
    Private _Descuento As Decimal
    Private _TarifaIva As Decimal
    Private _NumeroRemision As String
    Private _Ensamblado As Integer
    Private _Anulado As Integer
    Private _NumeroPedido As String
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _Serie As String
    Private _Dolares As Decimal
    Private _CodigoProd As String
    Private _PlanProd As String
    Private _DescripcionDos As String
    Private _Base As Integer
    Private _Mitad As Integer
    Private _Division As Integer
    Private _Personas As Decimal
    Private _Impreso As Integer

    ''' <summary>
    ''' Queue of row IDs waiting for Eliminar, which deletes each one and then clears the queue. A
    ''' VB Collection accepts duplicates, so adding the same ID twice queues it twice.
    ''' </summary>
    Private _DetallesEliminados As New Collection

    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get

    End Property

    ''' <summary>
    ''' Only records the ID in memory. Nothing reaches the table until Eliminar runs.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property

    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property

    Public Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property

    Public Property NumeroRemision() As String
        Get
            Return _NumeroRemision
        End Get
        Set(ByVal value As String)
            _NumeroRemision = value
        End Set
    End Property

    Public Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property

    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property

    Public Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal value As String)
            _NumeroPedido = value
        End Set
    End Property

    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property

    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal value As String)
            _UnidadMedida = value
        End Set
    End Property

    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property

    Public Property Dolares() As Decimal
        Get
            Return _Dolares
        End Get
        Set(ByVal value As Decimal)
            _Dolares = value
        End Set
    End Property

    Public Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal value As String)
            _CodigoProd = value
        End Set
    End Property

    Public Property PlanProd() As String
        Get
            Return _PlanProd
        End Get
        Set(ByVal value As String)
            _PlanProd = value
        End Set
    End Property

    Public Property DescripcionDos() As String
        Get
            Return _DescripcionDos
        End Get
        Set(ByVal value As String)
            _DescripcionDos = value
        End Set
    End Property

    Public Property Base() As Integer
        Get
            Return _Base
        End Get
        Set(ByVal value As Integer)
            _Base = value
        End Set
    End Property

    Public Property Mitad() As Integer
        Get
            Return _Mitad
        End Get
        Set(ByVal value As Integer)
            _Mitad = value
        End Set
    End Property

    Public Property Division() As Integer
        Get
            Return _Division
        End Get
        Set(ByVal value As Integer)
            _Division = value
        End Set
    End Property

    Public Property Personas() As Decimal
        Get
            Return _Personas
        End Get
        Set(ByVal value As Decimal)
            _Personas = value
        End Set
    End Property

    Public Property Impreso() As Integer
        Get
            Return _Impreso
        End Get
        Set(ByVal value As Integer)
            _Impreso = value
        End Set
    End Property

    ''' <summary>
    ''' Always appends a new row and never writes _Id, so the stored ID comes from the data layer
    ''' rather than from this object. Fields that were never set keep their defaults (Nothing for
    ''' strings, 0 for numbers) and are written as they are.
    ''' </summary>
    Public Sub InsertarDetalle()

        Dim Tran As New Transacciones

        ' Any exception from AddNew through Save reaches the Catch. The Catch cancels the
        ' transaction and rethrows with a bare Throw, which keeps the original stack trace for the
        ' caller.
        Tran.IniciarNoConfirmado()

        Try

            Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP


            With objDetalle
                ' AddNew creates an empty row. The assignments below fill it, and Save writes it.
                .AddNew()
                .NUMERO = _Numero
                .REFERENCIA = _Referencia
                .DESCRIPCION = _Descripcion
                .VALOR = _Valor
                .CANTIDAD = _Cantidad
                .DESCUENTO = _Descuento
                .TARIFAIVA = _TarifaIva
                .NUMEROREMISION = _NumeroRemision
                .ENSAMBLADO = _Ensamblado
                .ANULADO = _Anulado
                .NUMEROPEDIDO = _NumeroPedido
                .CCOSTOS = _Ccostos
                .UNIDADMEDIDA = _UnidadMedida
                .SERIE = _Serie
                .DOLARES = _Dolares
                .CODIGOPROD = _CodigoProd
                .PLANPROD = _PlanProd
                .DESCRIPCIONDOS = _DescripcionDos
                .BASE = _Base
                .MITAD = _Mitad
                .DIVISION = _Division
                .PERSONAS = _Personas
                .IMPRESO = _Impreso

                .Save()

            End With

            ' The commit runs only after Save has returned without error, so a failed insert never
            ' gets confirmed.
            Tran.Confirmar()

        Catch ex As Exception

            Tran.Cancelar()
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Filters on NUMERO equality and sorts by ID ascending, so lines come back in ID order.
    ''' ToTable builds a new DataTable from the default view, so edits to the result do not touch
    ''' the data object. A number with no rows gives an empty table.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable

        Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP

        With objDetalle
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy("ID", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function

    ''' <summary>
    ''' Matches on reference, number and division together, then overwrites every field, including
    ''' _Id, from the row the object is on after Load. The arguments come in the order Referencia,
    ''' Numero, Division, the same as Modificar but not EliminarLinea.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Referencia As String, ByVal Numero As String, ByVal Division As Integer)

        Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP


        With objDetalle
            .Where.REFERENCIA.Value = Referencia
            .Where.REFERENCIA.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.DIVISION.Value = Division
            .Where.DIVISION.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal

            .Query.Load()

            _Id = .ID
            _Numero = .NUMERO
            _Referencia = .REFERENCIA
            _Descripcion = .DESCRIPCION
            _Valor = .VALOR
            _Cantidad = .CANTIDAD
            _Descuento = .DESCUENTO
            _TarifaIva = .TARIFAIVA
            _NumeroRemision = .NUMEROREMISION
            _Ensamblado = .ENSAMBLADO
            _Anulado = .ANULADO
            _NumeroPedido = .NUMEROPEDIDO
            _Ccostos = .CCOSTOS
            _UnidadMedida = .UNIDADMEDIDA
            _Serie = .SERIE
            _Dolares = .DOLARES
            _CodigoProd = .CODIGOPROD
            _PlanProd = .PLANPROD
            _DescripcionDos = .DESCRIPCIONDOS
            _Base = .BASE
            _Mitad = .MITAD
            _Division = .DIVISION
            _Personas = .PERSONAS
            _Impreso = .IMPRESO

        End With

    End Sub

    ''' <summary>
    ''' The arguments only locate the row; the new values come from this object's fields, so set the
    ''' properties or call CargarDetalle first. NUMERO, REFERENCIA and DIVISION are overwritten too,
    ''' so the row's key can change. For example, Modificar("A", "1", 0) with _Division = 2 leaves
    ''' that row findable only under division 2.
    ''' </summary>
    Public Sub Modificar(ByVal Referencia As String, ByVal Numero As String, ByVal Division As Integer)

        Dim Tran As New Transacciones

        Tran.IniciarNoConfirmado()

        Try

            Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP

            With objDetalle

                .Where.REFERENCIA.Value = Referencia
                .Where.REFERENCIA.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.NUMERO.Value = Numero
                .Where.NUMERO.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.DIVISION.Value = Division
                .Where.DIVISION.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal

                .Query.Load()

                .NUMERO = _Numero
                .REFERENCIA = _Referencia
                .DESCRIPCION = _Descripcion
                .VALOR = _Valor
                .CANTIDAD = _Cantidad
                .DESCUENTO = _Descuento
                .TARIFAIVA = _TarifaIva
                .NUMEROREMISION = _NumeroRemision
                .ENSAMBLADO = _Ensamblado
                .ANULADO = _Anulado
                .NUMEROPEDIDO = _NumeroPedido
                .CCOSTOS = _Ccostos
                .UNIDADMEDIDA = _UnidadMedida
                .SERIE = _Serie
                .DOLARES = _Dolares
                .CODIGOPROD = _CodigoProd
                .PLANPROD = _PlanProd
                .DESCRIPCIONDOS = _DescripcionDos
                .BASE = _Base
                .MITAD = _Mitad
                .DIVISION = _Division
                .PERSONAS = _Personas
                .IMPRESO = _Impreso

                ' The single Save writes the overwritten values of the loaded row inside the
                ' transaction opened above.
                .Save()

            End With

            Tran.Confirmar()

        Catch ex As Exception
            Tran.Cancelar()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every queued ID in one transaction. The loop variable is a String, so each queued
    ''' Integer is converted to text before LoadByPrimaryKey receives it.
    ''' </summary>
    Public Sub Eliminar()

        Dim Tran As New Transacciones
        Tran.Iniciar()

        Dim ID As String

        Try

            For Each ID In _DetallesEliminados

                Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP

                With objDetalle

                    ' Each ID gets a fresh data object, so one row's load or delete cannot affect
                    ' the next.
                    .LoadByPrimaryKey(ID)

                    .MarkAsDeleted()

                    .Save()

                End With

            Next


            ' The queue is cleared only after every deletion has saved. If any step throws,
            ' execution jumps past this line, so the queue keeps all its IDs, and a retry attempts
            ' every one again, including rows already deleted.
            _DetallesEliminados.Clear()

            Tran.Confirmar()

        Catch ex As Exception

            Tran.Cancelar()
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Takes Numero before Referencia, unlike CargarDetalle and Modificar. Swapping the two
    ''' arguments here matches a different row or none.
    ''' </summary>
    Public Sub EliminarLinea(ByVal Numero As String, ByVal Referencia As String, ByVal Division As Integer)

        Dim Tran As New Transacciones
        Tran.Iniciar()

        Try

            Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP

            With objDetalle

                .Where.NUMERO.Value = Numero
                .Where.NUMERO.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.REFERENCIA.Value = Referencia
                .Where.REFERENCIA.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.DIVISION.Value = Division
                .Where.DIVISION.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                ' When several rows share the key, the ID ordering decides which row is current
                ' after Load. MarkAsDeleted then marks that current row, whereas EliminarTodos
                ' uses DeleteAll to remove every loaded row.
                .Query.AddOrderBy("ID", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()

                .MarkAsDeleted()

                .Save()

            End With

            Tran.Confirmar()

        Catch ex As Exception
            Tran.Cancelar()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Removes every row with the given number in one transaction. DeleteAll marks all loaded rows
    ''' and one Save writes the deletions, so a number with no rows deletes nothing.
    ''' </summary>
    Public Sub EliminarTodos(ByVal Numero As String)

        Dim Tran As New Transacciones
        Tran.Iniciar()

        Try

            Dim objDetalle As New CapaDatos.TBLDETALLESFACTURASTMP

            With objDetalle

                .Where.NUMERO.Value = Numero
                .Where.NUMERO.Operator() = MyGeneration.dOOdads.WhereParameter.Operand.Equal

                .Query.Load()

                ' Save must follow DeleteAll, because DeleteAll only marks rows and the table
                ' changes only when Save runs.
                .DeleteAll()
                .Save()

            End With

            Tran.Confirmar()

        Catch ex As Exception

            Tran.Cancelar()
            Throw

        End Try

    End Sub

End Class
