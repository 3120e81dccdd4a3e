' Holds one customer record in private fields behind pass-through properties, and moves it to and
' from the customer table through the TBLCLIENTES entity from CapaDatos. Insertar and Modificar
' copy the fields onto a new or key-loaded row and call Save, Eliminar marks a key-loaded row
' deleted, and CargarCliente fills the fields back from the row whose NIT matches.
' ValidarExistencia and the Listar functions build a fresh TBLCLIENTES per call and return results
' without touching the fields. The fields are the only state shared between methods, so what
' Insertar and Modificar write is whatever CargarCliente or the setters last put there.
Imports System.Data.SqlClient
Imports CapaDatos
Public Class Clientes
    ''' <summary>
    ''' _Nit is the key that Insertar writes. Modificar, Eliminar and CargarCliente take the key as
    ''' a parameter instead, so changing Nit after loading does not retarget those calls.
    ''' </summary>
    Private _Nit As String
    Private _RazonSocial As String
    Private _Contacto As String
    Private _Direccion As String
    Private _Ciudad As String
    Private _Telefonos As String
    ''' <summary>
    ''' _Telefono2 maps to the entity's TELEFONOS2 column, not to a column named after the field.
    ''' </summary>
    Private _Telefono2 As String
    Private _Fax As String
    Private _Email As String
    Private _PlazoCredito As Integer
    Private _Descuento As Decimal
    ''' <summary>
    ''' GranContribuyente, RetenedorFuente, AutoRetenedor, Simplificado, TipoDocumento and Contado
    ''' are kept as Integer, while Activo and RetenedorIca are Boolean. Each is passed to the row
    ''' unchanged, so the column types decide which values are accepted.
    ''' </summary>
    Private _GranContribuyente As Integer
    Private _RetenedorFuente As Integer
    Private _AutoRetenedor As Integer
    Private _CuentaContable As String
    Private _Simplificado As Integer
    Private _Localizacion As String
    Private _Clasificacion As String
    Private _Persona As String
    Private _Sector As String
    ''' <summary>
    ''' FechaNacimiento and FechaCreacion are DateTime value types. An unset one holds DateTime's
    ''' default rather than Nothing, and that default is what Insertar or Modificar would write.
    ''' </summary>
    Private _FechaNacimiento As DateTime
    Private _CodigoCiudad As String
    Private _Sexo As String
    Private _Categoria As String
    Private _Zona As String
    Private _TipoDocumento As Integer
    Private _Apellido1 As String
    Private _Apellido2 As String
    Private _Nombre1 As String
    Private _Nombre2 As String
    Private _Dv As String
    Private _Departamento As String
    Private _CodMediosMagneticos As String
    Private _NombreCiudad As String
    ''' <summary>
    ''' _CupoAsignado is a String while PrecioVenta and Descuento are Decimal; each is assigned to
    ''' the entity as it stands.
    ''' </summary>
    Private _CupoAsignado As String
    Private _PrecioVenta As Decimal
    Private _Activo As Boolean
    Private _Vendedor As String
    Private _RetenedorIca As Boolean
    Private _RegimenComun As String
    Private _RegimenSimplificado As String
    Private _DireccionEntrega As String
    Private _Observaciones As String
    Private _Pais As String
    Private _TipoCliente As String
    Private _CiudadEntrega As String
    Private _Contado As Integer
    Private _FechaCreacion As DateTime

    'getters y setters
    Property Nit() As String
        Get
            ' Every property in the class is a plain pass-through to its backing field with no
            ' validation, so empty strings, Nothing or any numeric value reach the row unchanged
            ' on the next Insertar or Modificar.
            Return _Nit
        End Get
        Set(ByVal value As String)
            _Nit = value
        End Set
    End Property

    Property RazonSocial() As String
        Get
            Return _RazonSocial
        End Get
        Set(ByVal value As String)
            _RazonSocial = value
        End Set
    End Property

    Property Contacto() As String
        Get
            Return _Contacto
        End Get
        Set(ByVal value As String)
            _Contacto = value
        End Set
    End Property

    Property Direccion() As String
        Get
            Return _Direccion
        End Get
        Set(ByVal value As String)
            _Direccion = value
        End Set
    End Property

    Property Ciudad() As String
        Get
            Return _Ciudad
        End Get
        Set(ByVal value As String)
            _Ciudad = value
        End Set
    End Property


    Property Telefonos() As String
        Get
            Return _Telefonos
        End Get
        Set(ByVal value As String)
            _Telefonos = value
        End Set
    End Property

    Property Telefono2() As String
        Get
            Return _Telefono2
        End Get
        Set(ByVal value As String)
            _Telefono2 = value
        End Set
    End Property

    Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
        End Set
    End Property

    Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Property PlazoCredito() As Integer
        Get
            Return _PlazoCredito
        End Get
        Set(ByVal value As Integer)
            _PlazoCredito = value
        End Set
    End Property


    Property GranContribuyente() As Integer
        Get
            Return _GranContribuyente
        End Get
        Set(ByVal value As Integer)
            _GranContribuyente = value
        End Set
    End Property

    Property AutoRetenedor() As Integer
        Get
            Return _AutoRetenedor
        End Get
        Set(ByVal value As Integer)
            _AutoRetenedor = value
        End Set
    End Property

    Property RetenedorFuente() As Integer
        Get
            Return _RetenedorFuente
        End Get
        Set(ByVal value As Integer)
            _RetenedorFuente = value
        End Set
    End Property

    Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal value As String)
            _CuentaContable = value
        End Set
    End Property

    Property Simplificado() As Integer
        Get
            Return _Simplificado
        End Get
        Set(ByVal value As Integer)
            _Simplificado = value
        End Set
    End Property

    Property Localizacion() As String
        Get
            Return _Localizacion
        End Get
        Set(ByVal value As String)
            _Localizacion = value
        End Set
    End Property

    Property Clasificacion() As String
        Get
            Return _Clasificacion
        End Get
        Set(ByVal value As String)
            _Clasificacion = value
        End Set
    End Property

    Property Persona() As String
        Get
            Return _Persona
        End Get
        Set(ByVal value As String)
            _Persona = value
        End Set
    End Property

    Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal value As String)
            _Sector = value
        End Set
    End Property

    Property FechaNacimiento() As DateTime
        Get
            Return _FechaNacimiento
        End Get
        Set(ByVal value As DateTime)
            _FechaNacimiento = value
        End Set
    End Property

    Property CodigoCiudad() As String
        Get
            Return _CodigoCiudad
        End Get
        Set(ByVal value As String)
            _CodigoCiudad = value
        End Set
    End Property

    Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal value As String)
            _Sexo = value
        End Set
    End Property

    Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal value As String)
            _Categoria = value
        End Set
    End Property

    Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal value As String)
            _Zona = value
        End Set
    End Property

    Property TipoDocumento() As Integer
        Get
            Return _TipoDocumento
        End Get
        Set(ByVal value As Integer)
            _TipoDocumento = value
        End Set
    End Property

    Property Apellido1() As String
        Get
            Return _Apellido1
        End Get
        Set(ByVal value As String)
            _Apellido1 = value
        End Set
    End Property

    Property Apellido2() As String
        Get
            Return _Apellido2
        End Get
        Set(ByVal value As String)
            _Apellido2 = value

        End Set
    End Property

    Property Nombre1() As String
        Get
            Return _Nombre1
        End Get
        Set(ByVal value As String)
            _Nombre1 = value

        End Set
    End Property

    Property Nombre2() As String
        Get
            Return _Nombre2
        End Get
        Set(ByVal value As String)
            _Nombre2 = value
        End Set
    End Property

    Property Dv() As String
        Get
            Return _Dv
        End Get
        Set(ByVal value As String)
            _Dv = value
        End Set
    End Property

    Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(ByVal value As String)
            _Departamento = value
        End Set
    End Property

    Property CodMediosMagneticos() As String
        Get
            Return _CodMediosMagneticos
        End Get
        Set(ByVal value As String)
            _CodMediosMagneticos = value
        End Set
    End Property

    Property NombreCiudad() As String
        Get
            Return _NombreCiudad
        End Get
        Set(ByVal value As String)
            _NombreCiudad = value
        End Set
    End Property

    Property CupoAsignado() As String
        Get
            Return _CupoAsignado
        End Get
        Set(ByVal value As String)
            _CupoAsignado = value
        End Set
    End Property

    Property Descuento() As Decimal
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Decimal)
            _Descuento = value
        End Set
    End Property

    Property PrecioVenta() As Decimal
        Get
            Return _PrecioVenta
        End Get
        Set(ByVal value As Decimal)
            _PrecioVenta = value
        End Set
    End Property

    Property Activo() As Boolean
        Get
            Return _Activo
        End Get
        Set(ByVal value As Boolean)
            _Activo = value
        End Set
    End Property

    Property Vendedor() As String
        Get
            Return _Vendedor
        End Get
        Set(ByVal value As String)
            _Vendedor = value
        End Set
    End Property

    Property RetenedorIca() As Boolean
        Get
            Return _RetenedorIca
        End Get
        Set(ByVal value As Boolean)
            _RetenedorIca = value
        End Set
    End Property

    Property RegimenComun() As String
        Get
            Return _RegimenComun
        End Get
        Set(ByVal value As String)
            _RegimenComun = value
        End Set
    End Property

    Property RegimenSimplificado() As String
        Get
            Return _RegimenSimplificado
        End Get
        Set(ByVal value As String)
            _RegimenSimplificado = value
        End Set
    End Property

    Property DireccionEntrega() As String
        Get
            Return _DireccionEntrega
        End Get
        Set(ByVal value As String)
            _DireccionEntrega = value
        End Set
    End Property

    Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property

    Property Pais() As String
        Get
            Return _Pais
        End Get
        Set(ByVal value As String)
            _Pais = value
        End Set
    End Property

    Property TipoCliente() As String
        Get
            Return _TipoCliente
        End Get
        Set(ByVal value As String)
            _TipoCliente = value
        End Set
    End Property

    Property CiudadEntrega() As String
        Get
            Return _CiudadEntrega
        End Get
        Set(ByVal value As String)
            _CiudadEntrega = value
        End Set
    End Property

    Property FechaCreacion() As DateTime
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal value As DateTime)
            _FechaCreacion = value
        End Set
    End Property

    Property Contado() As Integer
        Get
            Return _Contado
        End Get
        Set(ByVal value As Integer)
            _Contado = value
        End Set
    End Property

    'Métodos del CRUD
    Public Sub Insertar()
        ' Builds a brand-new entity per call, so nothing from earlier loads carries over. AddNew
        ' starts an empty row that the assignments below fill.
        Dim c As New TBLCLIENTES()

        With c
            .AddNew()
            ' The row's Nit comes from the field here, unlike Modificar where the key is the
            ' parameter. It receives whatever _Nit holds, which is Nothing if the setter was never
            ' called.
            .Nit = _Nit
            .Zona = _Zona
            .RazonSocial = _RazonSocial
            ' Sexo is read through its property, which returns _Sexo, so it is the same value as a
            ' direct field read.
            .Sexo = Sexo
            .Contacto = _Contacto
            .Direccion = _Direccion
            .Ciudad = _Ciudad
            .Telefonos = _Telefonos
            .TELEFONOS2 = _Telefono2
            .fax = _Fax
            .email = _Email
            .PlazoCredito = _PlazoCredito
            .CupoAsignado = _CupoAsignado
            .PrecioVenta = _PrecioVenta
            .Descuento = _Descuento
            .Activo = _Activo
            .Vendedor = _Vendedor
            .GranContribuyente = _GranContribuyente
            .RetenedorFuente = _RetenedorFuente
            .RetenedorIca = _RetenedorIca
            .CuentaContable = _CuentaContable
            .RegimenComun = _RegimenComun
            .RegimenSimplificado = _RegimenSimplificado
            .DireccionEntrega = _DireccionEntrega
            .Clasificacion = _Clasificacion
            .Observaciones = _Observaciones
            .Pais = _Pais
            .TipoCliente = _TipoCliente
            .Localizacion = _Localizacion
            .Persona = _Persona
            .Sector = _Sector
            .FechaNacimiento = _FechaNacimiento
            .CodigoCiudad = _CodigoCiudad
            .Categoria = _Categoria
            .CiudadEntrega = _CiudadEntrega
            .TipoDocumento = _TipoDocumento
            .Apellido1 = _Apellido1
            .Apellido2 = _Apellido2
            .Nombre1 = _Nombre1
            .Nombre2 = _Nombre2
            .Dv = _Dv
            .Simplificado = _Simplificado
            .AutoRetenedor = _AutoRetenedor
            .Departamento = _Departamento
            .CodMediosMagneticos = _CodMediosMagneticos
            .NombreCiudad = _NombreCiudad
            ' FechaCreacion is copied from the field, not taken from the clock, so a caller that
            ' never sets it stores DateTime's default.
            .FechaCreacion = _FechaCreacion
            .Contado = _Contado
            ' Save persists the row on the same entity instance that AddNew created.
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row whose primary key equals the Nit argument and overwrites every non-key column
    ''' with the current fields. Any field not loaded or set beforehand therefore replaces its
    ''' column with Nothing, zero, False or DateTime's default. Calling CargarCliente with the same
    ''' NIT first keeps untouched columns as they were.
    ''' </summary>
    Public Sub Modificar(ByVal Nit As String)
        Dim c As New TBLCLIENTES

        With c
            ' The Nit column itself is never assigned, so this method cannot change a customer's
            ' key, and _Nit plays no part here.
            .LoadByPrimaryKey(Nit)
            .Zona = _Zona
            .RazonSocial = _RazonSocial
            .Sexo = Sexo
            .Contacto = _Contacto
            .Direccion = _Direccion
            .Ciudad = _Ciudad
            .Telefonos = _Telefonos
            ' The second phone goes through s_TELEFONOS2 here, whereas Insertar assigns
            ' TELEFONOS2.
            .s_TELEFONOS2 = _Telefono2
            .fax = _Fax
            .email = _Email
            .PlazoCredito = _PlazoCredito
            .CupoAsignado = _CupoAsignado
            .PrecioVenta = _PrecioVenta
            .Descuento = _Descuento
            .Activo = _Activo
            .Vendedor = _Vendedor
            ' The assignments mirror Insertar apart from Nit. RetenedorFuente and
            ' GranContribuyente appear in swapped order, which has no effect because each sets a
            ' separate column.
            .RetenedorFuente = _RetenedorFuente
            .GranContribuyente = _GranContribuyente
            .RetenedorIca = _RetenedorIca
            .CuentaContable = _CuentaContable
            .RegimenComun = _RegimenComun
            .RegimenSimplificado = _RegimenSimplificado
            .DireccionEntrega = _DireccionEntrega
            .Clasificacion = _Clasificacion
            .Observaciones = _Observaciones
            .Pais = _Pais
            .TipoCliente = _TipoCliente
            .Localizacion = _Localizacion
            .Persona = _Persona
            .Sector = _Sector
            .FechaNacimiento = _FechaNacimiento
            .CodigoCiudad = _CodigoCiudad
            .Categoria = _Categoria
            .CiudadEntrega = _CiudadEntrega
            .TipoDocumento = _TipoDocumento
            .Apellido1 = _Apellido1
            .Apellido2 = _Apellido2
            .Nombre1 = _Nombre1
            .Nombre2 = _Nombre2
            .Dv = _Dv
            .Simplificado = _Simplificado
            .AutoRetenedor = _AutoRetenedor
            .Departamento = _Departamento
            .CodMediosMagneticos = _CodMediosMagneticos
            .NombreCiudad = _NombreCiudad
            .FechaCreacion = _FechaCreacion
            .Contado = _Contado
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads by primary key, flags the loaded row for deletion and saves. The delete only reaches
    ''' the table at Save, and it covers only what LoadByPrimaryKey returned, which is at most one
    ''' row for a primary key.
    ''' </summary>
    Public Sub Eliminar(ByVal Nit As String)
        Dim c As New TBLCLIENTES

        With c
            .LoadByPrimaryKey(Nit)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    'Métodos para cargar el formulario
    Public Function ValidarExistencia(ByVal Nit As String) As Boolean
        ' Answers whether a customer with exactly this NIT exists. A primary-key load yields zero
        ' or one rows, so RowCount is 0 for an unknown NIT and 1 otherwise.
        Dim c As New TBLCLIENTES
        c.LoadByPrimaryKey(Nit)
        If c.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim c As New TBLCLIENTES

        With c
            ' No Where condition is added, so Load fetches every customer, sorted by NIT
            ' ascending. ToTable returns a new DataTable built from the default view rather than
            ' the entity's own table.
            .Query.AddOrderBy("NIT", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNit(ByVal Nit As String) As DataTable
        Dim c As New TBLCLIENTES
        With c
            ' Wrapping the text in % on both sides makes a contains match. An argument of 123
            ' becomes %123% and matches a NIT such as 900123456 as well as 123 itself. An empty
            ' argument becomes %% and matches every non-null NIT. Percent or underscore characters
            ' inside the argument keep their LIKE wildcard meaning.
            .Where.Nit.Value = String.Format("%{0}%", Nit)
            ' Like is needed for the percent signs to act as wildcards. Under Equal, as in
            ' CargarCliente, they would be compared as literal characters.
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy("NIT", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal RazonSocial As String) As DataTable
        Dim c As New TBLCLIENTES
        With c
            ' Uses the same contains pattern on RAZONSOCIAL: sa becomes %sa% and matches any name
            ' containing those letters. Whether case matters depends on the database collation.
            .Where.RazonSocial.Value = String.Format("%{0}%", RazonSocial)
            .Where.RazonSocial.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy("RAZONSOCIAL", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal RazonSocial As String) As DataTable
        Dim c As New TBLCLIENTES
        With c
            ' Only a trailing % is added, so this is a starts-with match. A becomes A% and returns
            ' names beginning with A, while names that contain A only further along are left out.
            .Where.RazonSocial.Value = String.Format("{0}%", RazonSocial)
            .Where.RazonSocial.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy("RAZONSOCIAL", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' DefaultView.Table hands back the table the view sits on rather than a new copy from
            ' ToTable. The rows are already in RAZONSOCIAL order from the query's ORDER BY.
            Return .DefaultView.Table
        End With
    End Function

    Public Function ListarPorTelefono(ByVal Telefono As String) As DataTable
        Dim c As New TBLCLIENTES
        With c
            ' This is a starts-with match on the TELEFONOS column only, so a number held in
            ' TELEFONOS2 is not searched. 555 becomes 555% and matches 5551234 but not 3005551234.
            .Where.TELEFONOS.Value = String.Format("{0}%", Telefono)
            .Where.TELEFONOS.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            ' Results are sorted by RAZONSOCIAL, not by the phone being searched.
            .Query.AddOrderBy("RAZONSOCIAL", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Fills every field from the customer row whose NIT equals the argument, which prepares the
    ''' object for editing and a later Modificar with the same NIT.
    ''' </summary>
    Public Sub CargarCliente(ByVal Nit As String)
        Dim c As New TBLCLIENTES

        With c
            ' Unlike the Listar functions, the NIT is matched with Equal and no wildcards, so only
            ' an exact key is loaded.
            .Where.Nit.Value = Nit
            .Where.Nit.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            ' Each field is read from the entity after Load. _Nit takes the stored value, so an
            ' Insertar afterwards would reuse this key.
            _Nit = .Nit
            _Zona = .Zona
            _RazonSocial = .RazonSocial
            _Sexo = .Sexo
            _Contacto = .Contacto
            _Direccion = .Direccion
            _Ciudad = .Ciudad
            _Telefonos = .Telefonos
            ' TELEFONOS2 is read back into _Telefono2; Insertar writes that column through
            ' TELEFONOS2 and Modificar through s_TELEFONOS2.
            _Telefono2 = .TELEFONOS2
            _Fax = .Fax
            _Email = .Email
            _PlazoCredito = .PlazoCredito
            _CupoAsignado = .CupoAsignado
            _PrecioVenta = .PrecioVenta
            _Descuento = .Descuento
            _Activo = .Activo
            _Vendedor = .Vendedor
            _RetenedorFuente = .RetenedorFuente
            _GranContribuyente = .GranContribuyente
            _RetenedorIca = .RetenedorIca
            _CuentaContable = .CuentaContable
            _RegimenComun = .RegimenComun
            _RegimenSimplificado = .RegimenSimplificado
            _DireccionEntrega = .DireccionEntrega
            _Clasificacion = .Clasificacion
            _Observaciones = .Observaciones
            _Pais = .Pais
            _TipoCliente = .TipoCliente
            _Localizacion = .Localizacion
            _Persona = .Persona
            _Sector = .Sector
            _FechaNacimiento = .FechaNacimiento
            _CodigoCiudad = .CodigoCiudad
            _Categoria = .Categoria
            _CiudadEntrega = .CiudadEntrega
            _TipoDocumento = .TipoDocumento
            _Apellido1 = .Apellido1
            _Apellido2 = .Apellido2
            _Nombre1 = .Nombre1
            _Nombre2 = .Nombre2
            _Dv = .Dv
            _Simplificado = .Simplificado
            _AutoRetenedor = .AutoRetenedor
            _Departamento = .Departamento
            _CodMediosMagneticos = .CodMediosMagneticos
            _NombreCiudad = .NombreCiudad
            _FechaCreacion = .FechaCreacion
            ' _Contado is the last of the 48 fields copied here. A field added to the class must
            ' also be added here, in Insertar and in Modificar, or it will not round-trip between
            ' the object and the table.
            _Contado = .Contado
        End With
    End Sub
End Class
