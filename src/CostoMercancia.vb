''' <summary>
''' One merchandise cost record for a warehouse. Id, Bodega and Orden together form the key passed
''' to LoadByPrimaryKey in Modificar and ValidarExistencia.
''' </summary>
Public Class CostoMercancia

    ''' <summary>
    ''' Each of these fields matches one column of CapaDatos.TBLCOSTOMERCANCIA. Insertar and
    ''' Modificar copy all 21 fields out, and ValidarExistencia copies all 21 back in. A field added
    ''' here has to be added to all three lists, or it is silently left out of reads or writes.
    ''' </summary>
    Private _Id As String
    Private _Bodega As String
    Private _Ccostos As String
    Private _Mes As String
    Private _Referencia As String
    Private _Numero As String
    Private _Ensamblado As Integer
    Private _Fecha As Date
    Private _SaldoInicial As Decimal
    Private _CostoInicial As Decimal
    Private _SaldoAcumulado As Decimal
    Private _Cantidad As Decimal
    Private _Valor As Decimal
    Private _Descuento As Decimal
    Private _CostoMercancia As Decimal
    Private _UltimoCosto As Decimal
    Private _Orden As Integer
    ''' <summary>
    ''' The field is an Integer while its Anulado property is typed Decimal. Conversion happens in
    ''' the property, not in the save.
    ''' </summary>
    Private _Anulado As Integer
    Private _CostoInicialAjustado As Decimal
    ''' <summary>
    ''' No property exposes this field. Outside the class, only ValidarExistencia can fill it. On a
    ''' fresh object, Insertar writes it as 0.
    ''' </summary>
    Private _CostoMercanciaAjustado As Decimal
    Private _UltimoCostoAjustado As Decimal

    ''' <summary>
    ''' The constructor assigns nothing, so every field holds its type default until a setter or
    ''' ValidarExistencia fills it.
    ''' </summary>
    Public Sub New()


    End Sub

    ''' <summary>
    ''' Setters store values exactly as given, with no checks. Nothing reaches the table until
    ''' Insertar or Modificar runs.
    ''' </summary>
    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get
        Set(ByVal Value As String)
            _Bodega = Value
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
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

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Public Property SaldoInicial() As Decimal
        Get
            Return _SaldoInicial
        End Get
        Set(ByVal Value As Decimal)
            _SaldoInicial = Value
        End Set
    End Property

    Public Property CostoInicial() As Decimal
        Get
            Return _CostoInicial
        End Get
        Set(ByVal Value As Decimal)
            _CostoInicial = Value
        End Set
    End Property

    Public Property Id() As String
        Get
            Return _Id
        End Get
        Set(ByVal Value As String)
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
    Public Property SaldoAcumulado() As Decimal
        Get
            Return _SaldoAcumulado
        End Get
        Set(ByVal Value As Decimal)
            _SaldoAcumulado = Value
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

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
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
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Value As Decimal)
            _Descuento = Value
        End Set
    End Property
    Public Property CostoMercancia() As Decimal
        Get
            Return _CostoMercancia
        End Get
        Set(ByVal Value As Decimal)
            _CostoMercancia = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set
    End Property


    Public Property UltimoCosto() As Decimal
        Get
            Return _UltimoCosto
        End Get
        Set(ByVal Value As Decimal)
            _UltimoCosto = Value
        End Set
    End Property

    ''' <summary>
    ''' This Integer is the Orden value that gets saved. The String Orden parameter of Modificar and
    ''' ValidarExistencia is used only for the lookup.
    ''' </summary>
    Public Property Orden() As Integer
        Get
            Return _Orden
        End Get
        Set(ByVal Value As Integer)
            _Orden = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading widens the Integer field to Decimal with no loss. Setting narrows implicitly, which
    ''' rounds to the nearest whole number with halves going to the even neighbour. For example, 2.5
    ''' is stored as 2 and 3.5 as 4. A value outside the Integer range throws OverflowException.
    ''' </summary>
    Public Property Anulado() As Decimal
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Decimal)
            _Anulado = Value
        End Set
    End Property

    Public Property CostoInicialAjustado() As Decimal
        Get
            Return _CostoInicialAjustado
        End Get
        Set(ByVal Value As Decimal)
            _CostoInicialAjustado = Value
        End Set
    End Property

    Public Property UltimoCostoAjustado() As Decimal
        Get
            Return _UltimoCostoAjustado
        End Get
        Set(ByVal Value As Decimal)
            _UltimoCostoAjustado = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates a new row from the current fields. A new table object is built on every call, so
    ''' nothing carries over between calls. Fields never set are written with their type defaults,
    ''' as described in Modificar.
    ''' </summary>
    Public Sub Insertar()

        Dim loTable As New CapaDatos.TBLCOSTOMERCANCIA
        With loTable

            ' AddNew comes before the column assignments, which then fill the row it creates.
            .AddNew()
            .Id = _Id
            .Bodega = _Bodega
            .Mes = _Mes
            .Ccostos = _Ccostos
            .Referencia = _Referencia
            .Numero = _Numero
            .Ensamblado = _Ensamblado
            .Fecha = _Fecha
            .Saldo_inicial = _SaldoInicial
            .Costo_inicial = _CostoInicial
            .Saldo_acumulado = _SaldoAcumulado
            .Cantidad = _Cantidad
            .Valor = _Valor
            .Descuento = _Descuento
            .Costo_mercancia = _CostoMercancia
            .Ultimo_costo = _UltimoCosto
            .Orden = _Orden
            ' The Integer field is written, so any rounding from the Anulado setter has already
            ' happened.
            .Anulado = _Anulado
            .Costo_inicial_ajustado = _CostoInicialAjustado
            ' This is 0 unless an earlier ValidarExistencia on this object loaded a stored value.
            .Costo_mercancia_ajustado = _CostoMercanciaAjustado
            .Ultimo_costo_ajustado = _UltimoCostoAjustado
            ' Save is the only call that persists the row. The assignments above stay inside
            ' loTable until then.
            .Save()

        End With

    End Sub

    ''' <summary>
    ''' The parameters only locate the stored row. Every column written afterwards, key columns
    ''' included, comes from this object's fields. If _Id, _Bodega or _Orden differ from the
    ''' parameters, the loaded row receives the object's key values.
    ''' </summary>
    Public Sub Modificar(ByVal Id As String, ByVal Bodega As String, ByVal Orden As String)

        Dim loTable As New CapaDatos.TBLCOSTOMERCANCIA
        With loTable

            ' All three key parts arrive as strings, Orden included, although the Orden field is
            ' an Integer.
            .LoadByPrimaryKey(Id, Bodega, Orden)
            ' Each column is assigned from the fields as they stand. Any field never set or loaded
            ' is written with its type default: Nothing for strings, 0 for numbers, and #1/1/0001#
            ' for Fecha.
            .Id = _Id
            .Bodega = _Bodega
            .Mes = _Mes
            .Ccostos = _Ccostos
            .Referencia = _Referencia
            .Numero = _Numero
            .Ensamblado = _Ensamblado
            .Fecha = _Fecha
            .Saldo_inicial = _SaldoInicial
            .Costo_inicial = _CostoInicial
            .Saldo_acumulado = _SaldoAcumulado
            .Cantidad = _Cantidad
            .Valor = _Valor
            .Descuento = _Descuento
            .Costo_mercancia = _CostoMercancia
            .Ultimo_costo = _UltimoCosto
            ' The stored Orden comes from the Integer field, not from the String parameter.
            ' Setting the Orden property before calling moves the row's key.
            .Orden = _Orden
            .Anulado = _Anulado
            .Costo_inicial_ajustado = _CostoInicialAjustado
            .Costo_mercancia_ajustado = _CostoMercanciaAjustado
            .Ultimo_costo_ajustado = _UltimoCostoAjustado

            ' One Save writes all 21 columns together, after every assignment is done.
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Returns True when a row with this key exists. As a side effect it copies every column into
    ''' this object, so a later Modificar with the same key writes those values back unless they are
    ''' changed in between.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Id As String, ByVal Bodega As String, ByVal Orden As String) As Boolean
        ' Like the other methods, this uses its own table object, so the lookup shares no state
        ' with earlier calls.
        Dim loTable As New CapaDatos.TBLCOSTOMERCANCIA

        ' The lookup runs before the With block. RowCount below reflects only this key.
        loTable.LoadByPrimaryKey(Id, Bodega, Orden)
        With loTable
            ' When no row matches, the method returns False and leaves the current fields exactly
            ' as they were.
            If loTable.RowCount > 0 Then

                ' The key columns are copied back as well. Afterwards _Orden holds the stored
                ' Integer rather than the String used to find it, and _Id and _Bodega hold the
                ' stored values.
                _Id = .Id
                _Bodega = .Bodega
                _Mes = .Mes
                _Ccostos = .Ccostos
                _Referencia = .Referencia
                _Numero = .Numero
                _Ensamblado = .Ensamblado
                _Fecha = .Fecha
                _SaldoInicial = .Saldo_inicial
                _CostoInicial = .Costo_inicial
                _SaldoAcumulado = .Saldo_acumulado
                _Cantidad = .Cantidad
                _Valor = .Valor
                _Descuento = .Descuento
                _CostoMercancia = .Costo_mercancia
                _UltimoCosto = .Ultimo_costo
                _Orden = .Orden
                ' The stored value goes straight into the Integer field, so the Anulado setter's
                ' Decimal rounding is not applied here.
                _Anulado = .Anulado
                _CostoInicialAjustado = .Costo_inicial_ajustado
                ' Apart from the field's declaration, this is the only place
                ' _CostoMercanciaAjustado is assigned.
                _CostoMercanciaAjustado = .Costo_mercancia_ajustado
                _UltimoCostoAjustado = .Ultimo_costo_ajustado

                ' True means the fields now match the stored row, so Modificar with the same key
                ' rewrites it unchanged unless properties are set in between.
                Return True
            Else
                ' Nothing was copied, so a following Modificar would write whatever the fields
                ' held before this call.
                Return False
            End If
        End With
    End Function

End Class
