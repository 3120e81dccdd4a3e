Imports System.Data
Imports CapaDatos

''' <summary>
''' Business object for a cost centre: a name, an integer Tipo and the ledger account codes for
''' sales, purchases, cost of goods, inventory and adjustments. Every column is listed in Insertar,
''' Modificar and CargarCentroCosto. A new column must be added in all three, or it will be lost on
''' save or on load.
''' </summary>
Public Class CentrosCostos

    ''' <summary>
    ''' Holds the key that Insertar writes and CargarCentroCosto fills. Modificar and Eliminar find
    ''' their row by their own Codigo argument, so setting this property does not change which row
    ''' they touch.
    ''' </summary>
    Private _Codigo As String
    Private _Nombre As String
    Private _Ventas As String
    Private _DescuentoVentas As String
    Private _DevolucionVentas As String
    Private _Compras As String
    Private _DescuentoCompras As String
    Private _DevolucionCompras As String
    Private _CostoMercancia As String
    ''' <summary>
    ''' Tipo is the only numeric field; every account field is a string.
    ''' </summary>
    Private _Tipo As Integer
    Private _EntradasEspeciales As String
    Private _SalidasEspeciales As String
    Private _Inventarios As String
    Private _Remisiones As String
    Private _CostoMercanciaAjustado As String
    Private _InventariosAjustado As String
    Private _Traslados As String
    Private _CuentaEnsamblados As String
    Private _CuentaAjusteInventarios As String
    Private _CuentaAjusteCMV As String

    ''' <summary>
    ''' Every string field starts as Nothing and Tipo as 0. Insertar writes those values as they
    ''' stand unless the properties are set or CargarCentroCosto is called first.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' The properties only store and return their backing fields, with no checks. Data moves to and
    ''' from the table only through Insertar, Modificar and CargarCentroCosto.
    ''' </summary>
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property
    Public Property Ventas() As String
        Get
            Return _Ventas
        End Get
        Set(ByVal value As String)
            _Ventas = value
        End Set
    End Property
    Public Property DescuentoVentas() As String
        Get
            Return _DescuentoVentas
        End Get
        Set(ByVal value As String)
            _DescuentoVentas = value
        End Set
    End Property
    Public Property DevolucionVentas() As String
        Get
            Return _DevolucionVentas
        End Get
        Set(ByVal value As String)
            _DevolucionVentas = value
        End Set
    End Property
    Public Property Compras() As String
        Get
            Return _Compras
        End Get
        Set(ByVal value As String)
            _Compras = value
        End Set
    End Property
    Public Property DescuentoCompras() As String
        Get
            Return _DescuentoCompras
        End Get
        Set(ByVal value As String)
            _DescuentoCompras = value
        End Set
    End Property
    Public Property DevolucionCompras() As String
        Get
            Return _DevolucionCompras
        End Get
        Set(ByVal value As String)
            _DevolucionCompras = value
        End Set
    End Property
    Public Property CostoMercancia() As String
        Get
            Return _CostoMercancia
        End Get
        Set(ByVal value As String)
            _CostoMercancia = value
        End Set
    End Property
    ''' <summary>
    ''' Tipo defaults to 0 on a new object. Insertar and Modificar write it unconditionally, so a
    ''' caller that never sets it saves 0.
    ''' </summary>
    Public Property Tipo() As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal value As Integer)
            _Tipo = value
        End Set
    End Property
    Public Property EntradasEspeciales() As String
        Get
            Return _EntradasEspeciales
        End Get
        Set(ByVal value As String)
            _EntradasEspeciales = value
        End Set
    End Property
    Public Property SalidasEspeciales() As String
        Get
            Return _SalidasEspeciales
        End Get
        Set(ByVal value As String)
            _SalidasEspeciales = value
        End Set
    End Property
    Public Property Inventarios() As String
        Get
            Return _Inventarios
        End Get
        Set(ByVal value As String)
            _Inventarios = value
        End Set
    End Property
    Public Property Remisiones() As String
        Get
            Return _Remisiones
        End Get
        Set(ByVal value As String)
            _Remisiones = value
        End Set
    End Property

    Public Property CostoMercanciaAjustado() As String
        Get
            Return _CostoMercanciaAjustado
        End Get
        Set(ByVal value As String)
            _CostoMercanciaAjustado = value
        End Set
    End Property

    Public Property InventariosAjustado() As String
        Get
            Return _InventariosAjustado
        End Get
        Set(ByVal value As String)
            _InventariosAjustado = value
        End Set
    End Property
    Public Property Traslados() As String
        Get
            Return _Traslados
        End Get
        Set(ByVal value As String)
            _Traslados = value
        End Set
    End Property
    Public Property CuentaEnsamblados As String
        Get
            Return _CuentaEnsamblados
        End Get
        Set(ByVal value As String)
            _CuentaEnsamblados = value
        End Set
    End Property
    Public Property CuentaAjusteInventarios As String
        Get
            Return _CuentaAjusteInventarios
        End Get
        Set(ByVal value As String)
            _CuentaAjusteInventarios = value
        End Set
    End Property
    Public Property CuentaAjusteCMV As String
        Get
            Return _CuentaAjusteCMV
        End Get
        Set(ByVal value As String)
            _CuentaAjusteCMV = value
        End Set
    End Property
    ''' <summary>
    ''' Writes all twenty fields, including CODIGO, into a new row.
    ''' </summary>
    Public Sub Insertar()

        ' Each method creates its own TBLCENTROSCOSTOS, so no table state carries over between
        ' calls. This object keeps only the field values.
        Dim Insertar As New TBLCENTROSCOSTOS

        With Insertar
            ' AddNew must come before the assignments so they fill the new row.
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .VENTAS = _Ventas
            .DESCUENTOVENTAS = _DescuentoVentas
            .DEVOLUCIONVENTAS = _DevolucionVentas
            .COMPRAS = _Compras
            .DESCUENTOCOMPRAS = _DescuentoCompras
            .DEVOLUCIONCOMPRAS = _DevolucionCompras
            .COSTOMERCANCIA = _CostoMercancia
            .TIPO = _Tipo
            .ENTRADASESPECIALES = _EntradasEspeciales
            .SALIDASESPECIALES = _SalidasEspeciales
            .INVENTARIOS = _Inventarios
            .REMISIONES = _Remisiones
            .COSTOMERCANCIAAJUSTADO = _CostoMercanciaAjustado
            .INVENTARIOSAJUSTADO = _InventariosAjustado
            .TRASLADOS = _Traslados
            .CUENTAENSAMBLADOS = _CuentaEnsamblados
            .CUENTAAJUSTEINVENTARIOS = _CuentaAjusteInventarios
            .CUENTAAJUSTECMV = _CuentaAjusteCMV
            ' Save persists the one added row. Nothing here checks for an existing code before
            ' saving, so call ValidarExistencia first if a duplicate code must be caught before
            ' the save.
            .Save()
        End With


    End Sub
    ''' <summary>
    ''' Rewrites every field except CODIGO, which stays as found by the key. Every field is assigned
    ''' from this object, so load it with CargarCentroCosto first when only some values should
    ''' change.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        ' The row is chosen by the Codigo argument, while _Codigo is ignored here. An object
        ' loaded from code "A" can therefore overwrite row "B" with A's values.
        Dim Modificar As New TBLCENTROSCOSTOS

        With Modificar
            ' The assignments below act on whatever row this load makes current. They are made
            ' before Save, so all of them go to the database together.
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .VENTAS = _Ventas
            .DESCUENTOVENTAS = _DescuentoVentas
            .DEVOLUCIONVENTAS = _DevolucionVentas
            .COMPRAS = _Compras
            .DESCUENTOCOMPRAS = _DescuentoCompras
            .DEVOLUCIONCOMPRAS = _DevolucionCompras
            .COSTOMERCANCIA = _CostoMercancia
            .TIPO = _Tipo
            .ENTRADASESPECIALES = _EntradasEspeciales
            .SALIDASESPECIALES = _SalidasEspeciales
            .INVENTARIOS = _Inventarios
            .REMISIONES = _Remisiones
            .COSTOMERCANCIAAJUSTADO = _CostoMercanciaAjustado
            .INVENTARIOSAJUSTADO = _InventariosAjustado
            .TRASLADOS = _Traslados
            .CUENTAENSAMBLADOS = _CuentaEnsamblados
            .CUENTAAJUSTEINVENTARIOS = _CuentaAjusteInventarios
            .CUENTAAJUSTECMV = _CuentaAjusteCMV
            ' Save writes the changed values of the loaded row back in one step.
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' Deletion is keyed on the argument, like Modificar, and leaves this object's fields as they
    ''' were. Its values can still be passed to Insertar to recreate the row.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)

        Dim Eliminar As New TBLCENTROSCOSTOS

        With Eliminar
            .LoadByPrimaryKey(Codigo)
            ' Only Save removes the row.
            .MarkAsDeleted()
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' LoadByPrimaryKey filters on the key, so RowCount is either 0 or 1 for a given code. The If
    ''' below turns that count into the result.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean

        Dim CentrosCostos As New TBLCENTROSCOSTOS
        CentrosCostos.LoadByPrimaryKey(Codigo)


        ' True only when a row with this key exists.
        If CentrosCostos.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Loads every row with no filter, so the result grows with the whole table.
    ''' </summary>
    Public Function ListarTodos() As DataTable

        Dim Tabla As New TBLCENTROSCOSTOS

        With Tabla
            ' Unlike the other lists in these classes, ordered by name rather than code.
            .Query.AddOrderBy(TBLCENTROSCOSTOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' DefaultView.ToTable builds a new DataTable from the view's rows. Changes the caller
            ' makes to it do not reach this TBLCENTROSCOSTOS instance.
            Return .DefaultView.ToTable

        End With


    End Function
    ''' <summary>
    ''' Substring search on the code rather than an exact lookup. Use CargarCentroCosto or
    ''' ValidarExistencia when exactly one code is meant.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable

        Dim Tabla As New TBLCENTROSCOSTOS

        With Tabla
            ' "10" becomes "%10%", matching codes such as 101 or 210. A % or _ in the input acts
            ' as a wildcard, and empty text lists every non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            ' Results sort by code ascending, so "%10%" returns 101 before 210 when the codes sort
            ' in that order.
            .Query.AddOrderBy(TBLCENTROSCOSTOS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    ''' <summary>
    ''' Substring search on the name, ordered by name. For example, "ven" becomes "%ven%" and
    ''' matches "Ventas" and "Inventarios" alike, subject to the database's case rules.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim Tabla As New TBLCENTROSCOSTOS

        With Tabla
            ' As in ListarPorCodigo, % or _ typed by the user act as wildcards. Empty input lists
            ' every row with a non-null name.
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLCENTROSCOSTOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    ''' <summary>
    ''' Meant for filtering by leading letters, e.g. "A" becomes "A%" and lists every name starting
    ''' with A. The parameter is a name fragment, not a single character.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable

        Dim Tabla As New TBLCENTROSCOSTOS

        With Tabla
            ' Prefix match: "Ad" becomes "Ad%", matching "Admin" but not "Gerencia Admin".
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLCENTROSCOSTOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' Returns the underlying table, not a copy as the other lists do.
            Return .DefaultView.Table

        End With

    End Function
    ''' <summary>
    ''' Fills this object from one row, so it can be edited and passed to Modificar. It uses an
    ''' equality filter and Query.Load rather than LoadByPrimaryKey, but for a key column the row
    ''' found is the same.
    ''' </summary>
    Public Sub CargarCentroCosto(ByVal Codigo As String)

        Dim Tabla As New TBLCENTROSCOSTOS

        With Tabla
            ' Exact match, unlike ListarPorCodigo. "10" finds only code 10, never 101.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            ' Reads the current row after loading with the equality filter on CODIGO.
            _Codigo = Tabla.CODIGO
            ' Each field is overwritten from the table, in the same order as Insertar. After this,
            ' every property reflects the stored row, and a Modificar that changes one property
            ' keeps the rest.
            _Nombre = Tabla.NOMBRE
            _Ventas = Tabla.VENTAS
            _DescuentoVentas = Tabla.DESCUENTOVENTAS
            _DevolucionVentas = Tabla.DEVOLUCIONVENTAS
            _Compras = Tabla.COMPRAS
            _DescuentoCompras = Tabla.DESCUENTOCOMPRAS
            _DevolucionCompras = Tabla.DEVOLUCIONCOMPRAS
            _CostoMercancia = Tabla.COSTOMERCANCIA
            ' TIPO is read into the only Integer field. Every other column here is copied as a
            ' string.
            _Tipo = Tabla.TIPO
            _EntradasEspeciales = Tabla.ENTRADASESPECIALES
            _SalidasEspeciales = Tabla.SALIDASESPECIALES
            _Inventarios = Tabla.INVENTARIOS
            _Remisiones = Tabla.REMISIONES
            _CostoMercanciaAjustado = Tabla.COSTOMERCANCIAAJUSTADO
            _InventariosAjustado = Tabla.INVENTARIOSAJUSTADO
            _Traslados = Tabla.TRASLADOS
            _CuentaEnsamblados = Tabla.CUENTAENSAMBLADOS
            _CuentaAjusteInventarios = Tabla.CUENTAAJUSTEINVENTARIOS
            ' This is the last of the twenty columns read. A column added to the table must also
            ' be added here and in Insertar and Modificar, or it will not round-trip.
            _CuentaAjusteCMV = Tabla.CUENTAAJUSTECMV
        End With
    End Sub
End Class
