' Keeps one salesperson record in memory and maps it to the TBLVENDEDORES table through CapaDatos.
' The caller fills the properties before Insertar or Modificar, or CargarVendedor fills them from
' a stored row. ValidarExistencia and the Listar functions query the table without touching the
' fields. Codigo is the key passed to LoadByPrimaryKey, and Eliminar removes the row outright
' instead of flagging it.
Imports System.Data.SqlClient
Imports CapaDatos

Public Class Vendedores

    Private _Codigo As String
    Private _Nombre As String
    Private _Cedula As String
    Private _FechaIngreso As Date
    Private _Comision As Decimal
    Private _Recaudo0 As Decimal
    Private _Recaudo30 As Decimal
    Private _Recaudo60 As Decimal
    Private _Recaudo90 As Decimal
    Private _Email As String
    Private _Direccion As String
    Private _Telefonos As String
    Private _Celular As String
    Private _Cargo As String
    Private _Localizacion As String
    Private _Clasificacion As String
    Private _Persona As String
    Private _Sector As String
    Private _FechaNacimiento As Date
    Private _Sexo As String
    Private _Categoria As String
    Private _Zona As String

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Public Property Cedula() As String
        Get
            Return _Cedula
        End Get
        Set(ByVal Value As String)
            _Cedula = Value
        End Set
    End Property

    Public Property FechaIngreso() As Date
        Get
            Return _FechaIngreso
        End Get
        Set(ByVal Value As Date)
            _FechaIngreso = Value
        End Set
    End Property

    Public Property Comision() As Decimal
        Get
            Return _Comision
        End Get
        Set(ByVal Value As Decimal)
            _Comision = Value
        End Set
    End Property

    Public Property Recaudo0() As Decimal
        Get
            Return _Recaudo0
        End Get
        Set(ByVal Value As Decimal)
            _Recaudo0 = Value
        End Set
    End Property

    Public Property Recaudo30() As Decimal
        Get
            Return _Recaudo30
        End Get
        Set(ByVal Value As Decimal)
            _Recaudo30 = Value
        End Set
    End Property

    Public Property Recaudo60() As Decimal
        Get
            Return _Recaudo60
        End Get
        Set(ByVal Value As Decimal)
            _Recaudo60 = Value
        End Set
    End Property

    Public Property Recaudo90() As Decimal
        Get
            Return _Recaudo90
        End Get
        Set(ByVal Value As Decimal)
            _Recaudo90 = Value
        End Set
    End Property


    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property

    Public Property Direccion() As String
        Get
            Return _Direccion
        End Get
        Set(ByVal Value As String)
            _Direccion = Value
        End Set
    End Property

    Public Property Telefonos() As String
        Get
            Return _Telefonos
        End Get
        Set(ByVal Value As String)
            _Telefonos = Value
        End Set
    End Property

    Public Property Celular() As String
        Get
            Return _Celular
        End Get
        Set(ByVal Value As String)
            _Celular = Value
        End Set
    End Property

    Public Property Cargo() As String
        Get
            Return _Cargo
        End Get
        Set(ByVal Value As String)
            _Cargo = Value
        End Set
    End Property


    Public Property Localizacion() As String
        Get
            Return _Localizacion
        End Get
        Set(ByVal Value As String)
            _Localizacion = Value
        End Set
    End Property


    Public Property Clasificacion() As String
        Get
            Return _Clasificacion
        End Get
        Set(ByVal Value As String)
            _Clasificacion = Value
        End Set
    End Property


    Public Property Persona() As String
        Get
            Return _Persona
        End Get
        Set(ByVal Value As String)
            _Persona = Value
        End Set
    End Property


    Public Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal Value As String)
            _Sector = Value
        End Set
    End Property


    Public Property FechaNacimiento() As Date
        Get
            Return _FechaNacimiento
        End Get
        Set(ByVal Value As Date)
            _FechaNacimiento = Value
        End Set
    End Property

    Public Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal Value As String)
            _Sexo = Value
        End Set
    End Property

    Public Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal Value As String)
            _Categoria = Value
        End Set
    End Property

    Public Property Zona() As String
        Get
            Return _Zona
        End Get
        Set(ByVal Value As String)
            _Zona = Value
        End Set
    End Property
    'Métodos
    Public Sub Insertar()
        ' AddNew starts a new row keyed by _Codigo. Codigo is the key LoadByPrimaryKey uses, so
        ' check it with ValidarExistencia before inserting.
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES

            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .CEDULA = _Cedula
            .FECHAINGRESO = _FechaIngreso
            .COMISION = _Comision
            .RECAUDO0 = _Recaudo0
            .RECAUDO60 = _Recaudo60
            .RECAUDO30 = _Recaudo30
            .RECAUDO90 = _Recaudo90
            .EMAIL = _Email
            .DIRECCION = _Direccion
            .TELEFONOS = _Telefonos
            .CELULAR = _Celular
            .CARGO = _Cargo
            .LOCALIZACION = _Localizacion
            .CLASIFICACION = _Clasificacion
            .PERSONA = _Persona
            .FECHANACIMIENTO = _FechaNacimiento
            .SEXO = _Sexo
            .CATEGORIA = _Categoria
            ' Save commits the new row. Until then the assignments exist only in memory.
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Finds the row by the Codigo argument, and the key column itself is never rewritten. All
    ''' other mapped columns are overwritten from the fields, so call CargarVendedor first when only
    ''' some values change.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES

            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .CEDULA = _Cedula
            .FECHAINGRESO = _FechaIngreso
            .COMISION = _Comision
            .RECAUDO0 = _Recaudo0
            .RECAUDO30 = _Recaudo30
            .RECAUDO60 = _Recaudo60
            .RECAUDO90 = _Recaudo90
            .EMAIL = _Email
            .DIRECCION = _Direccion
            .TELEFONOS = _Telefonos
            .CELULAR = _Celular
            .CARGO = _Cargo
            .LOCALIZACION = _Localizacion
            .CLASIFICACION = _Clasificacion
            .PERSONA = _Persona
            .FECHANACIMIENTO = _FechaNacimiento
            .SEXO = _Sexo
            .CATEGORIA = _Categoria
            .Save()

        End With
    End Sub

    ''' <summary>
    ''' Removes the row permanently. MarkAsDeleted only flags the loaded row, and Save sends the
    ''' delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when LoadByPrimaryKey finds a row for the code, otherwise False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim TBLVENDEDORES As New TBLVENDEDORES

        TBLVENDEDORES.LoadByPrimaryKey(Codigo)
        If TBLVENDEDORES.RowCount > 0 Then
            Return (True)
        End If

        Return (False)
    End Function

    Public Function ListarTodos() As DataTable
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES
            ' Returns all salespeople sorted by code in ascending order.
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable()
        End With
    End Function

    ' Proceso Buscar de Vendedores
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES
            ' Substring match on the code: "05" is wrapped as %05% and finds 005, 050 and A05. An
            ' empty argument matches every non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES
            ' Runs the same substring search on the name. "ana" becomes %ana% and matches names
            ' containing it anywhere, with case handling left to the database collation.
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable()
        End With
    End Function

    ' Proceso Buscar Avanzado
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES
            ' Prefix match only: "Al" becomes Al%, so Alba matches but Sal does not. This is the
            ' letter-by-letter search.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' Unlike the other listings, returns the view's Table property rather than the new
            ' table that ToTable builds.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Fills the fields from the row keyed by Codigo, as the counterpart of Insertar. A following
    ''' Modificar writes the same values back unless the caller edits them.
    ''' </summary>
    Public Sub CargarVendedor(ByVal Codigo As String)

        Dim TBLVENDEDORES As New TBLVENDEDORES
        With TBLVENDEDORES
            ' Every assignment below reads the row this call loaded, so the load must come first.
            .LoadByPrimaryKey(Codigo)

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Cedula = .CEDULA
            _Cargo = .CARGO
            _FechaIngreso = .FECHAINGRESO
            _Comision = .COMISION
            _Recaudo0 = .RECAUDO0
            _Recaudo30 = .RECAUDO30
            _Recaudo60 = .RECAUDO60
            _Recaudo90 = .RECAUDO90
            _Email = .EMAIL
            _Direccion = .DIRECCION
            _Telefonos = .TELEFONOS
            _Celular = .CELULAR
            _Cargo = _Cargo
            _Localizacion = .LOCALIZACION
            _Clasificacion = .CLASIFICACION
            _Persona = .PERSONA
            _FechaNacimiento = .FECHANACIMIENTO
            _Sexo = .SEXO
            _Categoria = .CATEGORIA

        End With
    End Sub

End Class
