' Maps two CapaDatos tables onto plain objects whose private fields mirror the columns:
' TBLDETALLESPLANCREDITO holds the installments of a credit plan and TBLPLANCREDITO holds its
' header. DetallesPlanCredito and PlanCredito follow the same pattern. Callers fill the properties
' and call an insert or update method, or call a load method that copies one row back into the
' fields. Every method builds a fresh dOOdads entity, so the fields are the only state shared
' between calls. Installments are looked up by the credit number in their Numero column, and
' DetallesPlanCredito queues Ids for deletion until Eliminar removes them in one pass.
Imports CapaDatos

Public Class DetallesPlanCredito

    ''' <summary>
    ''' Database Id of one installment; only the load methods fill it, because InsertarDetalle never
    ''' writes it.
    ''' </summary>
    Dim _Id As Integer
    ''' <summary>
    ''' Text of the credit number the installment belongs to; every installment query filters on it
    ''' with equality.
    ''' </summary>
    Dim _Numero As String
    Dim _NumeroCuota As Integer
    Dim _Valor As Decimal
    Dim _Fecha As Date
    Dim _SaldoAnterior As Decimal
    Dim _ValorPagado As Decimal
    Dim _Interes As Decimal
    Dim _Anticipo As Decimal
    Dim _ReciboCaja As String

    ''' <summary>
    ''' Pending deletions: Ids queued by AgregarDetalleEliminar and consumed by Eliminar. Duplicates
    ''' are allowed, so adding the same Id twice makes Eliminar process that Id twice.
    ''' </summary>
    Dim _DetallesEliminados As New Collection

    ''' <summary>
    ''' Returns the live collection rather than a copy, so anything a caller adds or removes changes
    ''' what Eliminar will delete.
    ''' </summary>
    Public ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Sub New()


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

    Public Property NumeroCuota() As Integer
        Get
            Return _NumeroCuota
        End Get
        Set(ByVal value As Integer)
            _NumeroCuota = value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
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

    Public Property SaldoAnterior() As Decimal
        Get
            Return _SaldoAnterior
        End Get
        Set(ByVal value As Decimal)
            _SaldoAnterior = value
        End Set
    End Property

    Public Property ValorPagado() As Decimal
        Get
            Return _ValorPagado
        End Get
        Set(ByVal value As Decimal)
            _ValorPagado = value
        End Set
    End Property

    Public Property Interes() As Decimal
        Get
            Return _Interes
        End Get
        Set(ByVal value As Decimal)
            _Interes = value
        End Set
    End Property

    Public Property Anticipo() As Decimal
        Get
            Return _Anticipo
        End Get
        Set(ByVal value As Decimal)
            _Anticipo = value
        End Set
    End Property

    Public Property ReciboCaja() As String
        Get
            Return _ReciboCaja
        End Get
        Set(ByVal value As String)
            _ReciboCaja = value
        End Set
    End Property

    ''' <summary>
    ''' Writes every field except _Id into a new row and saves it; the object's Id is left as it
    ''' was, so reload through CargarDetalles or a query to see the stored Id.
    ''' </summary>
    Public Sub InsertarDetalle()
        With New TBLDETALLESPLANCREDITO
            .AddNew()
            .Numero = _Numero
            .NumeroCuota = _NumeroCuota
            .Valor = _Valor
            .Fecha = _Fecha
            .SaldoAnterior = _SaldoAnterior
            .ValorPagado = _ValorPagado
            .Interes = _Interes
            .Anticipo = _Anticipo
            .ReciboCaja = _ReciboCaja
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Filters on both quota number and credit number, sorted by quota number, copies the row the
    ''' entity is positioned on after Load into all ten fields, and returns every match as a
    ''' detached table. For example, Numero 3 with credit "A-1" selects quota 3 of credit A-1.
    ''' </summary>
    Public Function CargarDetallesPorNumeroCuota(ByVal Numero As Integer, ByVal NumeroCredito As String) As DataTable
        With New TBLDETALLESPLANCREDITO
            .Where.NumeroCuota.Value = Numero
            .Where.NumeroCuota.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.Numero.Value = NumeroCredito
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(TBLDETALLESPLANCREDITO.ColumnNames.NumeroCuota, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            _Id = .Id
            _Numero = .Numero
            _NumeroCuota = .NumeroCuota
            _Valor = .Valor
            _Fecha = .Fecha
            _SaldoAnterior = .SaldoAnterior
            _ValorPagado = .ValorPagado
            _Interes = .Interes
            _Anticipo = .Anticipo
            _ReciboCaja = .ReciboCaja
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Returns every installment of one credit, ordered by Id, and leaves the object's fields
    ''' untouched.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As DataTable
        With New TBLDETALLESPLANCREDITO
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(TBLDETALLESPLANCREDITO.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Loads one installment by its primary key and copies all ten columns into the fields.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        With New TBLDETALLESPLANCREDITO
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _NumeroCuota = .NumeroCuota
            _Valor = .Valor
            _Fecha = .Fecha
            _SaldoAnterior = .SaldoAnterior
            _ValorPagado = .ValorPagado
            _Interes = .Interes
            _Anticipo = .Anticipo
            _ReciboCaja = .ReciboCaja
        End With
    End Sub


    ''' <summary>
    ''' The Id argument is compared with NumeroCuota, not with the Id column, so the row is found by
    ''' quota number within credit Numero. Save writes back the row the entity is positioned on
    ''' after Load. Only the five payment columns are overwritten, while Numero, NumeroCuota, Valor
    ''' and Fecha keep their stored values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer, ByVal Numero As String)

        With New TBLDETALLESPLANCREDITO
            .Where.NumeroCuota.Value = Id
            .Where.NumeroCuota.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(TBLDETALLESPLANCREDITO.ColumnNames.NumeroCuota, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            .SaldoAnterior = _SaldoAnterior
            .ValorPagado = _ValorPagado
            .Interes = _Interes
            .Anticipo = _Anticipo
            .ReciboCaja = _ReciboCaja
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Deletes each queued Id one row at a time, each with its own Save, and then empties the
    ''' queue.
    ''' </summary>
    Public Sub Eliminar()
        Dim Cadena As String

        ' Each Integer stored in the collection becomes text in Cadena and is turned back into a
        ' number by CInt before the key lookup.
        For Each Cadena In _DetallesEliminados
            With New TBLDETALLESPLANCREDITO
                .LoadByPrimaryKey(CInt(Cadena))
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' The queue is cleared only after the loop, so a Save that throws leaves every Id in
        ' place, including those already deleted.
        _DetallesEliminados.Clear()
    End Sub

End Class

Public Class PagosPlanCredito

    Public Sub New()

    End Sub

End Class

''' <summary>
''' Header of a credit plan, keyed by the text Numero; every method here finds its row through that
''' key or through the invoice number in Factura.
''' </summary>
Public Class PlanCredito

    Dim _Numero As String
    Dim _Fecha As Date
    Dim _Factura As String
    Dim _Valor As Decimal
    Dim _Nit As String
    Dim _FormaPago As String
    Dim _Meses As Decimal
    Dim _Dias As Integer
    Dim _NumeroCuotas As Integer
    Dim _CuotaInicial As Decimal
    Dim _Interes As Decimal
    Dim _InteresMora As Decimal
    Dim _ConfiguracionCredito As String

    Public Sub New()

    End Sub

    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property

    Public Property Factura() As String
        Get
            Return _Factura
        End Get
        Set(ByVal value As String)
            _Factura = value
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

    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property

    Public Property FormaPago() As String
        Get
            Return _FormaPago
        End Get
        Set(ByVal value As String)
            _FormaPago = value
        End Set
    End Property

    Public Property Meses() As Decimal
        Get
            Return _Meses
        End Get
        Set(ByVal value As Decimal)
            _Meses = value
        End Set
    End Property

    Public Property Dias() As Integer
        Get
            Return _Dias
        End Get
        Set(ByVal value As Integer)
            _Dias = value
        End Set
    End Property

    Public Property NumeroCuotas() As Integer
        Get
            Return _NumeroCuotas
        End Get
        Set(ByVal value As Integer)
            _NumeroCuotas = value
        End Set
    End Property

    Public Property CuotaInicial() As Decimal
        Get
            Return _CuotaInicial
        End Get
        Set(ByVal value As Decimal)
            _CuotaInicial = value
        End Set
    End Property

    Public Property Interes() As Decimal
        Get
            Return _Interes
        End Get
        Set(ByVal value As Decimal)
            _Interes = value
        End Set
    End Property

    Public Property InteresMora() As Decimal
        Get
            Return _InteresMora
        End Get
        Set(ByVal value As Decimal)
            _InteresMora = value
        End Set
    End Property

    Public Property ConfiguracionCredito() As String
        Get
            Return _ConfiguracionCredito
        End Get
        Set(ByVal value As String)
            _ConfiguracionCredito = value
        End Set
    End Property

    ''' <summary>
    ''' Numero comes from the caller and is written as the key; Meses is assigned twice with the
    ''' same value, so the second assignment changes nothing.
    ''' </summary>
    Public Sub Insertar()
        With New TBLPLANCREDITO
            .AddNew()
            .Numero = _Numero
            .Fecha = _Fecha
            .Factura = _Factura
            .Valor = _Valor
            .Nit = _Nit
            .FormaPago = _FormaPago
            .Meses = _Meses
            .Dias = _Dias
            .NumeroCuotas = _NumeroCuotas
            .CuotaInicial = _CuotaInicial
            .Meses = _Meses
            .Interes = _Interes
            .InteresMora = _InteresMora
            .ConfiguracionCredito = _ConfiguracionCredito
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads by the Numero argument and overwrites every other column from the fields; the key is
    ''' never rewritten, so _Numero plays no part here.
    ''' </summary>
    Public Sub Modificar(ByVal Numero As String)
        With New TBLPLANCREDITO
            .LoadByPrimaryKey(Numero)
            .Fecha = _Fecha
            .Factura = _Factura
            .Valor = _Valor
            .Nit = _Nit
            .FormaPago = _FormaPago
            .Meses = _Meses
            .Dias = _Dias
            .NumeroCuotas = _NumeroCuotas
            .CuotaInicial = _CuotaInicial
            .Meses = _Meses
            .Interes = _Interes
            .InteresMora = _InteresMora
            .ConfiguracionCredito = _ConfiguracionCredito
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the header by key, marks it deleted and saves, which removes the row; installment rows
    ''' carrying the same credit number are not touched by this method.
    ''' </summary>
    Public Sub Eliminar(ByVal Numero As String)
        With New TBLPLANCREDITO
            .LoadByPrimaryKey(Numero)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the key lookup returned at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        With New TBLPLANCREDITO
            .LoadByPrimaryKey(Numero)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        With New TBLPLANCREDITO
            .Query.AddOrderBy(TBLPLANCREDITO.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Wraps the text in % wildcards for a LIKE match, so "12" becomes "%12%" and finds numbers
    ''' such as 12, 112 or A-120.
    ''' </summary>
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable
        With New TBLPLANCREDITO
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLPLANCREDITO.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Unlike the other searches, this one requires an exact match on the invoice; all plans
    ''' sharing that invoice come back, ordered by Numero.
    ''' </summary>
    Public Function ListarPorFactura(ByVal Numero As String) As DataTable
        With New TBLPLANCREDITO
            .Where.Factura.Value = Numero
            .Where.Factura.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(TBLPLANCREDITO.ColumnNames.Numero, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Partial match on Nit with the same %text% pattern, sorted by Nit.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        With New TBLPLANCREDITO
            .Where.Nit.Value = String.Format("%{0}%", Nit)
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLPLANCREDITO.ColumnNames.Nit, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Filters by Numero equality instead of LoadByPrimaryKey, then copies the positioned row into
    ''' every field.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        With New TBLPLANCREDITO
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Numero = .Numero
            _Fecha = .Fecha
            _Factura = .Factura
            _Valor = .Valor
            _Nit = .Nit
            _FormaPago = .FormaPago
            _Meses = .Meses
            _Dias = .Dias
            _NumeroCuotas = .NumeroCuotas
            _CuotaInicial = .CuotaInicial
            _Meses = .Meses
            _Interes = .Interes
            _InteresMora = .InteresMora
            _ConfiguracionCredito = .ConfiguracionCredito
        End With
    End Sub

    ''' <summary>
    ''' Works like CargarEncabezado but locates the row by invoice. When several plans share the
    ''' invoice, the fields come from the row the entity is positioned on after Load, and the other
    ''' rows are ignored.
    ''' </summary>
    Public Sub CargarEncabezadoFactura(ByVal Numero As String)
        With New TBLPLANCREDITO
            .Where.Factura.Value = Numero
            .Where.Factura.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Numero = .Numero
            _Fecha = .Fecha
            _Factura = .Factura
            _Valor = .Valor
            _Nit = .Nit
            _FormaPago = .FormaPago
            _Meses = .Meses
            _Dias = .Dias
            _NumeroCuotas = .NumeroCuotas
            _CuotaInicial = .CuotaInicial
            _Meses = .Meses
            _Interes = .Interes
            _InteresMora = .InteresMora
            _ConfiguracionCredito = .ConfiguracionCredito
        End With
    End Sub


End Class
