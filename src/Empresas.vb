' Maps one row of the TBLEMPRESAS table onto private fields exposed as properties, and reads and
' writes that row through the dOOdads business entity. To add a company, callers fill the
' properties and call Insertar. To change one, they call CargarEmpresa to copy a stored row into
' the fields, edit them, and call Modificar with the key. Every method builds a fresh TBLEMPRESAS
' pointed at the "MiConnectionString2" entry of the application configuration, so no database
' object survives between calls. The listing functions return DataTables sorted by name or code
' and filtered with SQL LIKE patterns built from the argument.
Imports CapaDatos
Imports CapaDatos.TBLEMPRESAS
Imports MyGeneration.dOOdads
Imports System.Data
Imports CapaDatos.TBLINVFACTURA
Imports CapaDatos.TBLINVITEMFCTRVENTA
Imports CapaDatos.TBLINVENTARIO
Imports System.Configuration.ConfigurationManager

Public Class Empresas


    'Propiedades
    Dim _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property
    Dim _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property
    Dim _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property
    Dim _Direccion As String
    Public Property Direccion() As String
        Get
            Return _Direccion
        End Get
        Set(ByVal value As String)
            _Direccion = value
        End Set
    End Property
    Dim _Empresapyg As String
    Public Property Empresapyg() As String
        Get
            Return _Empresapyg
        End Get
        Set(ByVal value As String)
            _Empresapyg = value
        End Set
    End Property
    ''' <summary>
    ''' This and the following Integer fields are copied to and from their columns with no check of
    ''' their values. On a fresh instance they hold 0 until set or loaded, and Insertar and
    ''' Modificar write that 0.
    ''' </summary>
    Dim _GranContribuyente As Integer
    Public Property GranContribuyente() As Integer
        Get
            Return _GranContribuyente
        End Get
        Set(ByVal value As Integer)
            _GranContribuyente = value
        End Set
    End Property
    Dim _RetieneIca As Integer
    Public Property RetieneIca() As Integer
        Get
            Return _RetieneIca
        End Get
        Set(ByVal value As Integer)
            _RetieneIca = value
        End Set
    End Property
    Dim _Autoretenedor As Integer
    Public Property Autoretenedor() As Integer
        Get
            Return _Autoretenedor
        End Get
        Set(ByVal value As Integer)
            _Autoretenedor = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other Decimal fields, this defaults to 0 and is written as is by Insertar and
    ''' Modificar.
    ''' </summary>
    Dim _Actualizacion_pyg As Decimal
    Public Property Actualizacion_pyg() As Decimal
        Get
            Return _Actualizacion_pyg
        End Get
        Set(ByVal value As Decimal)
            _Actualizacion_pyg = value
        End Set
    End Property
    Dim _Actualizar_Pos As Integer
    Public Property Actualizar_Pos() As Integer
        Get
            Return _Actualizar_Pos
        End Get
        Set(ByVal value As Integer)
            _Actualizar_Pos = value
        End Set
    End Property
    ''' <summary>
    ''' Has no public property, so outside code cannot set it. It gets a value only from
    ''' CargarEmpresa, and Insertar and Modificar write back whatever it holds, which is Nothing on
    ''' a fresh instance.
    ''' </summary>
    Dim _Tempario_default As String
    ''' <summary>
    ''' Dsn through Passwordbd are columns of the company row. The methods of this class connect
    ''' only through the configured connection string, never through these values.
    ''' </summary>
    Dim _Dsn As String
    Public Property Dsn() As String
        Get
            Return _Dsn
        End Get
        Set(ByVal value As String)
            _Dsn = value
        End Set
    End Property
    Dim _Ubicacion As Decimal
    Public Property Ubicacion() As Decimal
        Get
            Return _Ubicacion
        End Get
        Set(ByVal value As Decimal)
            _Ubicacion = value
        End Set
    End Property
    Dim _Pais As Decimal
    Public Property Pais() As Decimal
        Get
            Return _Pais
        End Get
        Set(ByVal value As Decimal)
            _Pais = value
        End Set
    End Property
    Dim _Motor As String
    Public Property Motor() As String
        Get
            Return _Motor
        End Get
        Set(ByVal value As String)
            _Motor = value
        End Set
    End Property
    Dim _Proveedor As String
    Public Property Proveedor() As String
        Get
            Return _Proveedor
        End Get
        Set(ByVal value As String)
            _Proveedor = value
        End Set
    End Property
    Dim _SeguridadIntegrada As String
    Public Property SeguridadIntegrada() As String
        Get
            Return _SeguridadIntegrada
        End Get
        Set(ByVal value As String)
            _SeguridadIntegrada = value
        End Set
    End Property
    Dim _SeguridadPersistente As String
    Public Property SeguridadPersistente() As String
        Get
            Return _SeguridadPersistente
        End Get
        Set(ByVal value As String)
            _SeguridadPersistente = value
        End Set
    End Property
    Dim _Loginbd As String
    Public Property Loginbd() As String
        Get
            Return _Loginbd
        End Get
        Set(ByVal value As String)
            _Loginbd = value
        End Set
    End Property
    Dim _Passwordbd As String
    Public Property Passwordbd() As String
        Get
            Return _Passwordbd
        End Get
        Set(ByVal value As String)
            _Passwordbd = value
        End Set
    End Property
    Dim _Despachos As Integer
    Public Property Despachos() As Integer
        Get
            Return _Despachos
        End Get
        Set(ByVal value As Integer)
            _Despachos = value
        End Set
    End Property
    Dim _ActualizacionCostoMercancia As Integer
    Public Property ActualizacionCostoMercancia() As Integer
        Get
            Return _ActualizacionCostoMercancia
        End Get
        Set(ByVal value As Integer)
            _ActualizacionCostoMercancia = value
        End Set
    End Property

    Dim _ActividadEconomica As String
    Public Property ActividadEconomica() As String
        Get
            Return _ActividadEconomica
        End Get
        Set(ByVal Value As String)
            _ActividadEconomica = Value
        End Set
    End Property
    Dim _CodigoDepartamento As String
    Public Property CodigoDepartamento() As String
        Get
            Return _CodigoDepartamento
        End Get
        Set(ByVal Value As String)
            _CodigoDepartamento = Value
        End Set
    End Property
    Dim _Email As String
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property

    Dim _WsPedidosClientes As Integer
    Public Property WsPedidosClientes() As Integer
        Get
            Return _WsPedidosClientes
        End Get
        Set(ByVal Value As Integer)
            _WsPedidosClientes = Value
        End Set
    End Property
    Dim _WsOrdenesCompras As Integer
    Public Property WsOrdenesCompras() As Integer
        Get
            Return _WsOrdenesCompras
        End Get
        Set(ByVal Value As Integer)
            _WsOrdenesCompras = Value
        End Set
    End Property

    Dim _PBVCompras As Integer
    Public Property PBVCompras() As Integer
        Get
            Return _PBVCompras
        End Get
        Set(ByVal Value As Integer)
            _PBVCompras = Value
        End Set
    End Property
    Dim _CarteraClientesFacturacion As Integer
    Public Property CarteraClientesFacturacion() As Integer
        Get
            Return _CarteraClientesFacturacion
        End Get
        Set(ByVal Value As Integer)
            _CarteraClientesFacturacion = Value
        End Set
    End Property
    Dim _Enviarfacturacioncartera As Integer
    Public Property Enviarfacturacioncartera() As Integer
        Get
            Return _Enviarfacturacioncartera
        End Get
        Set(ByVal Value As Integer)
            _Enviarfacturacioncartera = Value
        End Set
    End Property

    'Funciones y Procedimientos

    Public Sub Insertar()
        ' Builds a new row from every field, including CODIGO_EMP, and saves it as an insert. Call
        ' ValidarExistencia first if the key may already be stored.
        Dim X As New TBLEMPRESAS
        With X
            ' AddNew opens the empty row that the assignments below fill. Without it the setters
            ' would have no row to write to.
            .AddNew()
            ' Must be set before Save, which is the first step that reaches the database.
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            .CODIGO_EMP = _Codigo
            .Nombre = _Nombre
            .Nit = _Nit
            .Direccion = _Direccion
            .Empresapyg = _Empresapyg
            .Grancontribuyente = _GranContribuyente
            .Retieneica = _RetieneIca
            .Autoretenedor = _Autoretenedor
            .Actualizacion_pyg = _Actualizacion_pyg
            .Actualizar_pos = _Actualizar_Pos
            .Tempario_default = _Tempario_default
            .Dsn = _Dsn
            .Ubicacion = _Ubicacion
            .Pais = _Pais
            .Motor = _Motor
            .Proveedor = _Proveedor
            .Seguridadintegrada = _SeguridadIntegrada
            .Seguridadpersistente = _SeguridadPersistente
            .Loginbd = _Loginbd
            .Passwordbd = _Passwordbd
            .Despachos = _Despachos
            .Actualizacioncostomercancia = _ActualizacionCostoMercancia
            .ActividadEconomica = _ActividadEconomica
            .Cod_departamento = _CodigoDepartamento
            .Email = _Email
            .Wspedidosclientes = _WsPedidosClientes
            .Wsordenescompras = _WsOrdenesCompras
            .PBVCompras = _PBVCompras
            .Carteraclientesfacturacion = _CarteraClientesFacturacion
            .Enviarfacturacioncartera = _Enviarfacturacioncartera
            ' Save sends the pending new row to the database in one operation.
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Loads the row for Codigo and overwrites every column except CODIGO_EMP with the current
    ''' fields. A field the caller never set replaces the stored value with its default (Nothing or
    ''' 0), so load the row with CargarEmpresa first when only some values should change.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim x As New TBLEMPRESAS
        With x
            ' Set before LoadByPrimaryKey, because the load already reads from the database.
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            .LoadByPrimaryKey(Codigo)
            .Nombre = _Nombre
            .Nit = _Nit
            .Direccion = _Direccion
            .Empresapyg = _Empresapyg
            .Grancontribuyente = _GranContribuyente
            .Retieneica = _RetieneIca
            .Autoretenedor = _Autoretenedor
            .Actualizacion_pyg = _Actualizacion_pyg
            .Actualizar_pos = _Actualizar_Pos
            .Tempario_default = _Tempario_default
            .Dsn = _Dsn
            .Ubicacion = _Ubicacion
            .Pais = _Pais
            .Motor = _Motor
            .Proveedor = _Proveedor
            .Seguridadintegrada = _SeguridadIntegrada
            .Seguridadpersistente = _SeguridadPersistente
            .Loginbd = _Loginbd
            .Passwordbd = _Passwordbd
            .Despachos = _Despachos
            .Actualizacioncostomercancia = _ActualizacionCostoMercancia
            .ActividadEconomica = _ActividadEconomica
            .Cod_departamento = _CodigoDepartamento
            .Email = _Email
            .Wspedidosclientes = _WsPedidosClientes
            .Wsordenescompras = _WsOrdenesCompras
            .PBVCompras = _PBVCompras
            .Carteraclientesfacturacion = _CarteraClientesFacturacion
            .Enviarfacturacioncartera = _Enviarfacturacioncartera
            ' Writes the changed columns of the loaded row back under the unchanged key.
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Deletion is a three-step sequence. The row is loaded by key and marked, and nothing is
    ''' removed until Save runs.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim X As New TBLEMPRESAS
        With X
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Returns True when a row with this primary key exists.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        ' Only the row count matters here. The loaded row is discarded, and this object's fields
        ' stay as they were.
        Dim X As New TBLEMPRESAS
        X.ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
        X.LoadByPrimaryKey(Codigo)
        If X.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function ListarTodos() As DataTable

        Dim x As New TBLEMPRESAS
        With x
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            ' With no Where condition, Query.Load returns every company row, ordered by the
            ' "nombre" column ascending.
            .Query.AddOrderBy("nombre", WhereParameter.Dir.ASC)
            .Query.Load()

            ' DefaultView.ToTable returns a separate DataTable holding the view's rows, so the
            ' caller does not keep the entity's own table.
            Return .DefaultView.ToTable
        End With

    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim x As New TBLEMPRESAS
        With x
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            ' The argument is wrapped for a contains search. For example, "01" becomes "%01%",
            ' which matches codes such as "010" or "A01B". An empty argument gives "%%", which
            ' matches every non-null code.
            .Where.CODIGO_EMP.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO_EMP.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO_EMP", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim x As New TBLEMPRESAS
        With x
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            ' Same contains search as ListarPorCodigo, applied to the name. For example, "sur"
            ' becomes "%sur%".
            .Where.Nombre.Value = String.Format("%{0}%", Nombre)
            .Where.Nombre.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("nombre", WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Prefix search on the name, used for picking companies by their first letters.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim x As New TBLEMPRESAS
        With x
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            ' Only a trailing wildcard is added. For example, "A" becomes "A%", which matches
            ' names that start with A but not names that merely contain it.
            .Where.Nombre.Value = String.Format("{0}%", Nombre)
            .Where.Nombre.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("nombre", WhereParameter.Dir.ASC)
            .Query.Load()
            ' Unlike the other listings, this returns the view's underlying table itself rather
            ' than a copy made by ToTable.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Fills every field, including _Codigo and _Tempario_default, from the row whose CODIGO_EMP
    ''' equals Codigo. A later Modificar(Codigo) then writes the same values back unless the caller
    ''' changes them.
    ''' </summary>
    Public Sub CargarEmpresa(ByVal Codigo As String)
        Dim X As New TBLEMPRESAS
        With X
            .ConnectionString = ConnectionStrings("MiConnectionString2").ToString()
            .Where.CODIGO_EMP.Value = Codigo
            ' An Equal comparison is used here, so unlike ListarPorCodigo no wildcards are added
            ' and only the exact code matches.
            .Where.CODIGO_EMP.Operator = WhereParameter.Operand.Equal
            .Query.Load()

            ' The entity's column properties read the current row after Load, which is the first
            ' row returned.
            _Codigo = .CODIGO_EMP
            _Nombre = .Nombre
            _Nit = .Nit
            _Direccion = .Direccion
            _Empresapyg = .Empresapyg
            _GranContribuyente = .Grancontribuyente
            _RetieneIca = .Retieneica
            _Autoretenedor = .Autoretenedor
            _Actualizacion_pyg = .Actualizacion_pyg
            _Actualizar_Pos = .Actualizar_pos
            _Tempario_default = .Tempario_default
            _Dsn = .Dsn
            _Ubicacion = .Ubicacion
            _Pais = .Pais
            _Motor = .Motor
            _Proveedor = .Proveedor
            _SeguridadIntegrada = .Seguridadintegrada
            _SeguridadPersistente = .Seguridadpersistente
            _Loginbd = .Loginbd
            _Passwordbd = .Passwordbd
            _Despachos = .Despachos
            _ActualizacionCostoMercancia = .Actualizacioncostomercancia
            _ActividadEconomica = .ActividadEconomica
            _CodigoDepartamento = .Cod_departamento
            _Email = .Email
            _WsPedidosClientes = .Wspedidosclientes
            _WsOrdenesCompras = .Wsordenescompras
            _PBVCompras = .PBVCompras
            _CarteraClientesFacturacion = .Carteraclientesfacturacion
            _Enviarfacturacioncartera = .Enviarfacturacioncartera
        End With
    End Sub
End Class
