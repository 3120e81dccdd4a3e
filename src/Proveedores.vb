' Holds one supplier record in memory and moves it to and from the TBLPROVEEDORES table through
' the dOOdads entity that CapaDatos exposes. To write a row, callers fill the properties and then
' call Insertar or Modificar. CargarProveedor does the reverse: it fills the fields from the row
' whose NIT is given. Eliminar and ValidarExistencia act on a row by key and ignore the fields.
' Every method builds its own TBLPROVEEDORES instance, so between calls the only state kept is the
' private backing fields. The listing functions return DataTables filtered with LIKE patterns and
' sorted by NIT or RazonSocial.
Imports CapaDatos
Imports MyGeneration.dOOdads
''' <summary>
''' One instance can be reused for several operations, because each method opens a fresh entity.
''' Fields that CargarProveedor leaves untouched keep whatever value an earlier call put there.
''' </summary>
Public Class Proveedores

#Region "Propiedades"

#Region "Campos de la Tabla Proveedores"
    ''' <summary>
    ''' Each backing field below maps to the table column of the same name. Insertar, Modificar and
    ''' CargarProveedor copy them one by one, so a new column has to be added in all three places.
    ''' </summary>
    Private _Nit As String
    Public Property Nit() As String
        Get
            Return _Nit
        End Get
        Set(ByVal Valor As String)
            _Nit = Valor
        End Set
    End Property

    Private _RazonSocial As String
    Public Property RazonSocial() As String
        Get
            Return _RazonSocial
        End Get
        Set(ByVal Valor As String)
            _RazonSocial = Valor
        End Set
    End Property

    Private _Contacto As String
    Public Property Contacto() As String
        Get
            Return _Contacto
        End Get
        Set(ByVal Valor As String)
            _Contacto = Valor
        End Set
    End Property

    Private _Direccion As String
    Public Property Direccion() As String
        Get
            Return _Direccion
        End Get
        Set(ByVal Valor As String)
            _Direccion = Valor
        End Set
    End Property

    Private _Ciudad As String
    Public Property Ciudad() As String
        Get
            Return _Ciudad
        End Get
        Set(ByVal Valor As String)
            _Ciudad = Valor
        End Set
    End Property

    Private _Telefonos As String
    Public Property Telefonos() As String
        Get
            Return _Telefonos
        End Get
        Set(ByVal Valor As String)
            _Telefonos = Valor
        End Set
    End Property

    Private _Fax As String
    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal Valor As String)
            _Fax = Valor
        End Set
    End Property

    Private _Email As String
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Valor As String)
            _Email = Valor
        End Set
    End Property

    Private _PlazoCredito As Int32
    Public Property PlazoCredito() As Int32
        Get
            Return _PlazoCredito
        End Get
        Set(ByVal Valor As Int32)
            _PlazoCredito = Valor
        End Set
    End Property

    Private _GranContribuyente As Int32
    Public Property GranContribuyente() As Int32
        Get
            Return _GranContribuyente
        End Get
        Set(ByVal Valor As Int32)
            _GranContribuyente = Valor
        End Set
    End Property

    Private _AutoRetenedor As Int32
    Public Property AutoRetenedor() As Int32
        Get
            Return _AutoRetenedor
        End Get
        Set(ByVal Valor As Int32)
            _AutoRetenedor = Valor
        End Set
    End Property

    Private _OtroContacto As String
    Public Property OtroContacto() As String
        Get
            Return _OtroContacto
        End Get
        Set(ByVal Valor As String)
            _OtroContacto = Valor
        End Set
    End Property

    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal Valor As String)
            _CuentaContable = Valor
        End Set
    End Property

    Private _ProntoPago As Decimal
    Public Property ProntoPago() As Decimal
        Get
            Return _ProntoPago
        End Get
        Set(ByVal Valor As Decimal)
            _ProntoPago = Valor
        End Set
    End Property

    ''' <summary>
    ''' Declared as Decimal, and Insertar, Modificar and CargarProveedor all test it against 1 and
    ''' 2.
    ''' </summary>
    Private _TipoProveedor As Decimal
    Public Property TipoProveedor() As Decimal
        Get
            Return _TipoProveedor
        End Get
        Set(ByVal Valor As Decimal)
            _TipoProveedor = Valor
        End Set
    End Property

    Private _Comentarios As String
    Public Property Comentarios() As String
        Get
            Return _Comentarios
        End Get
        Set(ByVal Valor As String)
            _Comentarios = Valor
        End Set
    End Property

    ''' <summary>
    ''' Only the values 1 and 2 are ever written to or read from the CALIFICACION column. Any other
    ''' value is skipped in both directions, as traced in Insertar and CargarProveedor.
    ''' </summary>
    Private _Calificacion As Decimal
    Public Property Calificacion() As Decimal
        Get
            Return _Calificacion
        End Get
        Set(ByVal Valor As Decimal)
            _Calificacion = Valor
        End Set
    End Property

    Private _Simplificado As Int32
    Public Property Simplificado() As Int32
        Get
            Return _Simplificado
        End Get
        Set(ByVal Valor As Int32)
            _Simplificado = Valor
        End Set
    End Property

    Private _RetenedorFuente As Int32
    Public Property RetenedorFuente() As Int32
        Get
            Return _RetenedorFuente
        End Get
        Set(ByVal Valor As Int32)
            _RetenedorFuente = Valor
        End Set
    End Property

    Private _Localizacion As String
    Public Property Localizacion() As String
        Get
            Return _Localizacion
        End Get
        Set(ByVal Valor As String)
            _Localizacion = Valor
        End Set
    End Property

    Private _Clasificacion As String
    Public Property Clasificacion() As String
        Get
            Return _Clasificacion
        End Get
        Set(ByVal Valor As String)
            _Clasificacion = Valor
        End Set
    End Property

    Private _Persona As String
    Public Property Persona() As String
        Get
            Return _Persona
        End Get
        Set(ByVal Valor As String)
            _Persona = Valor
        End Set
    End Property

    Private _Sector As String
    Public Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal Valor As String)
            _Sector = Valor
        End Set
    End Property

    ''' <summary>
    ''' Insertar and Modificar write this unconditionally. If a caller never sets it, the column
    ''' receives the Date type's default value.
    ''' </summary>
    Private _FechaNacimiento As Date
    Public Property FechaNacimiento() As Date
        Get
            Return _FechaNacimiento
        End Get
        Set(ByVal Valor As Date)
            _FechaNacimiento = Valor
        End Set
    End Property

    Private _CodigoCiudad As String
    Public Property CodigoCiudad() As String
        Get
            Return _CodigoCiudad
        End Get
        Set(ByVal Valor As String)
            _CodigoCiudad = Valor
        End Set
    End Property

    Private _Sexo As String
    Public Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal Valor As String)
            _Sexo = Valor
        End Set
    End Property

    Private _Categoria As String
    Public Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal Valor As String)
            _Categoria = Valor
        End Set
    End Property

    Private _Zona As String
    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Valor As String)
            _Zona = Valor
        End Set
    End Property

    Private _Retencion As String
    Public Property Retencion() As String
        Get
            Return _Retencion
        End Get
        Set(ByVal Valor As String)
            _Retencion = Valor
        End Set
    End Property


    Private _TipoDocumento As Int32
    Public Property TipoDocumento() As Int32
        Get
            Return _TipoDocumento
        End Get
        Set(ByVal Valor As Int32)
            _TipoDocumento = Valor
        End Set
    End Property


    Private _Apellido1 As String
    Public Property Apellido1() As String
        Get
            Return _Apellido1
        End Get
        Set(ByVal Valor As String)
            _Apellido1 = Valor
        End Set
    End Property


    Private _Apellido2 As String
    Public Property Apellido2() As String
        Get
            Return _Apellido2
        End Get
        Set(ByVal Valor As String)
            _Apellido2 = Valor
        End Set
    End Property

    Private _Nombre1 As String
    Public Property Nombre1() As String
        Get
            Return _Nombre1
        End Get
        Set(ByVal Valor As String)
            _Nombre1 = Valor
        End Set
    End Property


    Private _Nombre2 As String
    Public Property Nombre2() As String
        Get
            Return _Nombre2
        End Get
        Set(ByVal Valor As String)
            _Nombre2 = Valor
        End Set
    End Property


    Private _Dv As String
    Public Property Dv() As String
        Get
            Return _Dv
        End Get
        Set(ByVal Valor As String)
            _Dv = Valor
        End Set
    End Property


    Private _Departamento As String
    Public Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(ByVal Valor As String)
            _Departamento = Valor
        End Set
    End Property

    Private _CodMediosMagneticos As String
    Public Property CodMediosMagneticos() As String
        Get
            Return _CodMediosMagneticos
        End Get
        Set(ByVal Valor As String)
            _CodMediosMagneticos = Valor
        End Set
    End Property

    Private _NombreCiudad As String
    Public Property NombreCiudad() As String
        Get
            Return _NombreCiudad
        End Get
        Set(ByVal Valor As String)
            _NombreCiudad = Valor
        End Set
    End Property

    Private _Descuento As Decimal
    Public Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal Valor As Decimal)
            _Descuento = Valor
        End Set
    End Property

#End Region

#End Region

#Region "Procedimientos Almacenados"

    ''' <summary>
    ''' Adds a new row built from the current field values and saves it in one call. A row with the
    ''' same NIT may already exist, so callers can check ValidarExistencia first.
    ''' </summary>
    Public Sub Insertar()
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            ' AddNew opens a new row in the entity, and every column assignment below goes into
            ' that row.
            .AddNew()
            .NIT = _Nit
            .TIPODOCUMENTO = _TipoDocumento
            .CODMEDIOSMAGNETICOS = _CodMediosMagneticos
            .DV = _Dv
            .RAZONSOCIAL = _RazonSocial
            .APELLIDO1 = _Apellido1
            .APELLIDO2 = _Apellido2
            .NOMBRE1 = _Nombre1
            .NOMBRE2 = _Nombre2
            ' The unconditional assignment on the next line runs after these two tests. The column
            ' always ends up equal to _TipoProveedor: for example 3 is stored as 3, just as 1 is
            ' stored as 1.
            If _TipoProveedor = 1 Then .TIPOPROVEEDOR = 1
            If _TipoProveedor = 2 Then .TIPOPROVEEDOR = 2
            .TIPOPROVEEDOR = _TipoProveedor
            ' CALIFICACION is set only when _Calificacion is 1 or 2. A value such as 0 or 3 leaves
            ' the new row's column unassigned.
            If _Calificacion = 1 Then .CALIFICACION = 1
            If _Calificacion = 2 Then .CALIFICACION = 2
            .OTROCONTACTO = _OtroContacto
            .CONTACTO = _Contacto
            .DIRECCION = _Direccion
            .CODIGOCIUDAD = _CodigoCiudad
            .CIUDAD = _Ciudad
            .DEPARTAMENTO = _Departamento
            .NOMBRECIUDAD = _NombreCiudad
            .TELEFONOS = _Telefonos
            .EMAIL = _Email
            .FAX = _Fax
            .RETENEDORFUENTE = _RetenedorFuente
            .PLAZOCREDITO = _PlazoCredito
            .PRONTOPAGO = _ProntoPago
            .DESCUENTO = _Descuento
            .CUENTACONTABLE = _CuentaContable
            .COMENTARIOS = _Comentarios
            .GRANCONTRIBUYENTE = _GranContribuyente
            .AUTORETENEDOR = _AutoRetenedor
            .SIMPLIFICADO = _Simplificado
            .LOCALIZACION = _Localizacion
            .CLASIFICACION = _Clasificacion
            .PERSONA = _Persona
            .SECTOR = _Sector
            .FECHANACIMIENTO = _FechaNacimiento
            .SEXO = _Sexo
            .CATEGORIA = _Categoria
            .ZONA = _Zona
            ' Save writes the pending new row to the database.
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Updates the row found by the Nit parameter, not by the _Nit field. The NIT column itself is
    ''' never reassigned, so this method cannot change a supplier's key.
    ''' </summary>
    Public Sub Modificar(ByVal Nit As String)
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores

            ' Loads the existing row so that the assignments below change it in place, and Save
            ' then turns them into an update of that row.
            .LoadByPrimaryKey(Nit)

            ' From here on the column list matches Insertar except for NIT. Every other column is
            ' overwritten with the current field values, so fields not loaded first through
            ' CargarProveedor replace the stored data with their defaults.
            .TIPODOCUMENTO = _TipoDocumento
            .CODMEDIOSMAGNETICOS = _CodMediosMagneticos
            .DV = _Dv
            .RAZONSOCIAL = _RazonSocial
            .APELLIDO1 = _Apellido1
            .APELLIDO2 = _Apellido2
            .NOMBRE1 = _Nombre1
            .NOMBRE2 = _Nombre2
            ' As in Insertar, the next line's assignment decides the final TIPOPROVEEDOR value,
            ' whatever these tests do.
            If _TipoProveedor = 1 Then .TIPOPROVEEDOR = 1
            If _TipoProveedor = 2 Then .TIPOPROVEEDOR = 2
            .TIPOPROVEEDOR = _TipoProveedor
            ' If _Calificacion is neither 1 nor 2, the loaded CALIFICACION value is kept
            ' unchanged. For example, a stored 2 stays 2 when _Calificacion is 0.
            If _Calificacion = 1 Then .CALIFICACION = 1
            If _Calificacion = 2 Then .CALIFICACION = 2
            .OTROCONTACTO = _OtroContacto
            .CONTACTO = _Contacto
            .DIRECCION = _Direccion
            .CODIGOCIUDAD = _CodigoCiudad
            .CIUDAD = _Ciudad
            .DEPARTAMENTO = _Departamento
            .NOMBRECIUDAD = _NombreCiudad
            .TELEFONOS = _Telefonos
            .EMAIL = _Email
            .FAX = _Fax
            .RETENEDORFUENTE = _RetenedorFuente
            .PLAZOCREDITO = _PlazoCredito
            .PRONTOPAGO = _ProntoPago
            .DESCUENTO = _Descuento
            .CUENTACONTABLE = _CuentaContable
            .COMENTARIOS = _Comentarios
            .GRANCONTRIBUYENTE = _GranContribuyente
            .AUTORETENEDOR = _AutoRetenedor
            .SIMPLIFICADO = _Simplificado
            .LOCALIZACION = _Localizacion
            .CLASIFICACION = _Clasificacion
            .PERSONA = _Persona
            .SECTOR = _Sector
            .FECHANACIMIENTO = _FechaNacimiento
            .SEXO = _Sexo
            .CATEGORIA = _Categoria
            .ZONA = _Zona
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes the row whose primary key equals Nit. The delete takes two steps: the row is marked
    ''' first, and Save then carries it out.
    ''' </summary>
    Public Sub Eliminar(ByVal Nit As String)
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            .LoadByPrimaryKey(Nit)
            ' MarkAsDeleted only flags the loaded row. Nothing reaches the database until the Save
            ' below.
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Reports whether a row with this primary key exists. It loads by key and counts the rows
    ''' returned, and never touches the instance fields.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Nit As String) As Boolean
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            .LoadByPrimaryKey(Nit)
            ' A primary-key lookup returns either zero rows or one, so RowCount is 0 when the NIT
            ' is absent and 1 when it exists.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

#Region "Métodos de Consulta"

    ''' <summary>
    ''' Returns every supplier with no filter, sorted by NIT in ascending order.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            ' The sort order is set on the query before Load, so the database returns the rows
            ' already ordered.
            .Query.AddOrderBy(TBLPROVEEDORES.ColumnNames.Nit, WhereParameter.Dir.ASC)
            .Query.Load()
            ' DefaultView.ToTable builds a new DataTable from the view. The caller therefore gets
            ' a table separate from the entity's own.
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Substring search on NIT. For example, "80" matches "9800123" as well as "80123", and the
    ''' results come back sorted by NIT.
    ''' </summary>
    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            ' The value is wrapped as "%value%" and paired with Like_ on the next line. Any % or _
            ' inside the input also acts as a SQL wildcard.
            .Where.NIT.Value = String.Format("%{0}%", Nit)
            .Where.NIT.Operator = WhereParameter.Operand.Like_
            .Query.AddOrderBy(TBLPROVEEDORES.ColumnNames.Nit, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Substring search on RazonSocial with the same "%value%" pattern as ListarPorNit. The results
    ''' come back sorted by RazonSocial.
    ''' </summary>
    Public Function ListarPorNombre(ByVal RazonSocial As String) As DataTable
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            .Where.RAZONSOCIAL.Value = String.Format("%{0}%", RazonSocial)
            .Where.RAZONSOCIAL.Operator = WhereParameter.Operand.Like_
            .Query.AddOrderBy(TBLPROVEEDORES.ColumnNames.RazonSocial, WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Prefix search on RazonSocial, which suits listing suppliers by their starting letters. For
    ''' example, "A" matches every name beginning with A.
    ''' </summary>
    Public Function ListarPorLetra(ByVal RazonSocial As String) As DataTable
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            ' Only a trailing % is appended, so the input must match the start of the column
            ' rather than any part of it.
            .Where.RAZONSOCIAL.Value = String.Format("{0}%", RazonSocial)
            .Where.RAZONSOCIAL.Operator = WhereParameter.Operand.Like_
            .Query.AddOrderBy(TBLPROVEEDORES.ColumnNames.RazonSocial, WhereParameter.Dir.ASC)
            .Query.Load()
            ' This returns DefaultView.Table, the view's underlying table, rather than a new table
            ' built by ToTable as in the other listing functions.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Fills the instance fields from the row whose NIT equals the argument, so the caller can read
    ''' them or edit them before calling Modificar. It filters with an Equal WHERE clause instead of
    ''' LoadByPrimaryKey.
    ''' </summary>
    Public Sub CargarProveedor(ByVal Nit As String)
        Dim objProveedores As New TBLPROVEEDORES
        With objProveedores
            ' Exact match on NIT: unlike ListarPorNit, no wildcards are added, and Equal is used
            ' as the operator.
            .Where.NIT.Value = Nit
            .Where.NIT.Operator = WhereParameter.Operand.Equal
            .Query.Load()
            ' Each column is copied from the row the entity holds after Load. The column list
            ' mirrors Insertar, so the two must stay in step.
            _Nit = .NIT
            _TipoDocumento = .TIPODOCUMENTO
            _CodMediosMagneticos = .CODMEDIOSMAGNETICOS
            _Dv = .DV
            _RazonSocial = .RAZONSOCIAL
            _Apellido1 = .APELLIDO1
            _Apellido2 = .APELLIDO2
            _Nombre1 = .NOMBRE1
            _Nombre2 = .NOMBRE2
            ' _TipoProveedor changes only when the stored value is 1 or 2. Otherwise it keeps its
            ' earlier value, which is 0 on a fresh instance.
            If .TIPOPROVEEDOR = 1 Then _TipoProveedor = 1
            If .TIPOPROVEEDOR = 2 Then _TipoProveedor = 2
            ' The same rule applies to _Calificacion. For example, a stored 3 leaves the field as
            ' it was, and a later Modificar with that value then leaves the column unchanged.
            If .CALIFICACION = 1 Then _Calificacion = 1
            If .CALIFICACION = 2 Then _Calificacion = 2
            _RetenedorFuente = .RETENEDORFUENTE
            _OtroContacto = .OTROCONTACTO
            _Contacto = .CONTACTO
            _Direccion = .DIRECCION
            _CodigoCiudad = .CODIGOCIUDAD
            _Ciudad = .CIUDAD
            _Departamento = .DEPARTAMENTO
            _NombreCiudad = .NOMBRECIUDAD
            _Telefonos = .TELEFONOS
            _Email = .EMAIL
            _Fax = .FAX
            _PlazoCredito = .PLAZOCREDITO
            _ProntoPago = .PRONTOPAGO
            _Descuento = .DESCUENTO
            _CuentaContable = .CUENTACONTABLE
            _Comentarios = .COMENTARIOS
            _GranContribuyente = .GRANCONTRIBUYENTE
            _AutoRetenedor = .AUTORETENEDOR
            _Simplificado = .SIMPLIFICADO
            _Localizacion = .LOCALIZACION
            _Clasificacion = .CLASIFICACION
            _Persona = .PERSONA
            _Sector = .SECTOR
            _FechaNacimiento = .FECHANACIMIENTO
            _Sexo = .SEXO
            _Categoria = .CATEGORIA
            _Zona = .ZONA
        End With

    End Sub

#End Region

#End Region

End Class
