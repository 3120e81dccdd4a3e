' Creates a SQL Server database for each company, and reads, edits, deletes and searches company
' rows through the CapaDatos.TBLEMPRESAS data object. A caller fills the public properties, plus
' Mes and Año, and then calls IniciarSubproceso. Its worker thread runs Iniciar. Iniciar calls
' CrearBD to drop and recreate the database named "GM" plus Codigo, calls Insertar to save the
' company row in the main database, runs db.sql piece by piece in one transaction, and then adds a
' control10 row. Progress is reported through ProcesoIniciado, ActualizarInfo and Finalizado. The
' bdCreada flag carries CrearBD's outcome to Iniciar, and CargarBanco loads a row into the same
' fields that Insertar and Modificar write.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Threading
Imports System.IO
''' <summary>
''' Holds one company's column values in private fields, so the record methods and the database
''' build share state through the instance rather than through parameters.
''' </summary>
Public Class Procesos
    ''' <summary>
    ''' Set only by IniciarSubproceso and read by DetenerSubproceso, so it is Nothing until the
    ''' first start.
    ''' </summary>
    Private thr As System.Threading.Thread
    ''' <summary>
    ''' Mes and Año must be set before the thread starts, because Iniciar writes them into the
    ''' control10 row and joins them to form anomescomienzo.
    ''' </summary>
    Public Mes As String
    Public Año As String
    Public AñoInicio As String
    Public Mensaje As String
    ''' <summary>
    ''' Server-level connection, opened only inside CrearBD from MiConnectionString2, used to drop
    ''' and create the company database.
    ''' </summary>
    Private conexion As SqlConnection
    ''' <summary>
    ''' Connection to the newly created company database, built by Iniciar from ArmarCadena; the
    ''' script transaction runs on it.
    ''' </summary>
    Private Conn As SqlConnection
    Private comando As New SqlCommand
    Private adaptador As New SqlDataAdapter
    Private dset As DataSet
    ''' <summary>
    ''' Set False at the start of CrearBD and True only after the CREATE succeeds; Iniciar checks it
    ''' right after that call.
    ''' </summary>
    Private bdCreada As Boolean

#Region "Eventos Publicos"
    ''' <summary>
    ''' These events are raised from the worker thread inside Iniciar, so handlers run on that
    ''' thread, and UI code that receives them must marshal to its own thread.
    ''' </summary>
    Public Delegate Sub ActualizarHandler(ByVal index As Integer)
    ''' <summary>
    ''' total is the number of pieces the script splits into, raised once before any piece runs;
    ''' ActualizarInfo then reports zero-based indexes up to total minus one.
    ''' </summary>
    Public Delegate Sub ProcesoHandler(ByVal total As Integer)
    ''' <summary>
    ''' Raised only after the script pieces and the control10 insert have committed; on a
    ''' SqlException Iniciar returns before reaching it.
    ''' </summary>
    Public Delegate Sub FinalizadoHandler()
    Public Event ActualizarInfo As ActualizarHandler
    Public Event ProcesoIniciado As ProcesoHandler
    Public Event Finalizado As FinalizadoHandler
#End Region

#Region " Campos de la tabla "
    Private _Codigo As String
    Private _Nombre As String
    Private _Nit As String
    Private _Direccion As String
    Private _Empresapyg As String
    Private _GranContribuyente As Integer
    Private _RetieneIca As Integer
    Private _Autoretenedor As Integer
    Private _Actualizacion_pyg As Decimal
    Private _Actualizar_Pos As Integer
    ''' <summary>
    ''' Has no public property: CargarBanco is the only method that sets it and Modificar the only
    ''' one that writes it back.
    ''' </summary>
    Private _Tempario_default As String
    Private _Dsn As String
    Private _Ubicacion As Decimal
    Private _Pais As Decimal
    ''' <summary>
    ''' Kept as text but stored as a decimal: Insertar and Modificar convert it with CDec, so it
    ''' must hold a number (CDec throws on "" or "abc"), and CargarBanco turns it back with CStr.
    ''' </summary>
    Private _Motor As String
    Private _Proveedor As String
    Private _SeguridadIntegrada As String
    Private _SeguridadPersistente As String
    Private _Loginbd As String
    Private _Passwordbd As String
    Private _Despachos As Integer
    Private _ActualizacionCostoMercancia As Integer
    Private _ActividadEconomica As String
    Private _CodigoDepartamento As String
    Private _Email As String
    Private _WsPedidosClientes As Integer
    Private _WsOrdenesCompras As Integer
    Private _PBVCompras As Integer
#End Region

#Region " Propiedades de la tabla "
    ''' <summary>
    ''' Codigo is both the company key and the suffix of its database name; for example, Codigo "01"
    ''' gives the database "GM01".
    ''' </summary>
    Public Property Codigo() As String
        Get
            Return Me._Codigo
        End Get
        Set(ByVal Value As String)
            Me._Codigo = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return Me._Nombre
        End Get
        Set(ByVal Value As String)
            Me._Nombre = Value
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return Me._Nit
        End Get
        Set(ByVal Value As String)
            Me._Nit = Value
        End Set
    End Property

    Public Property Direccion() As String
        Get
            Return Me._Direccion
        End Get
        Set(ByVal Value As String)
            Me._Direccion = Value
        End Set
    End Property

    Public Property Empresapyg() As String
        Get
            Return Me._Empresapyg
        End Get
        Set(ByVal Value As String)
            Me._Empresapyg = Value
        End Set
    End Property

    Public Property GranContribuyente() As Integer
        Get
            Return Me._GranContribuyente
        End Get
        Set(ByVal Value As Integer)
            Me._GranContribuyente = Value
        End Set
    End Property

    Public Property RetieneIca() As Integer
        Get
            Return Me._RetieneIca
        End Get
        Set(ByVal Value As Integer)
            Me._RetieneIca = Value
        End Set
    End Property

    Public Property Autoretenedor() As Integer
        Get
            Return Me._Autoretenedor
        End Get
        Set(ByVal Value As Integer)
            Me._Autoretenedor = Value
        End Set
    End Property

    Public Property Actualizacion_pyg() As Decimal
        Get
            Return Me._Actualizacion_pyg
        End Get
        Set(ByVal Value As Decimal)
            Me._Actualizacion_pyg = Value
        End Set
    End Property

    Public Property Actualizar_Pos() As Integer
        Get
            Return Me._Actualizar_Pos
        End Get
        Set(ByVal Value As Integer)
            Me._Actualizar_Pos = Value
        End Set
    End Property

    Public Property Dsn() As String
        Get
            Return Me._Dsn
        End Get
        Set(ByVal Value As String)
            Me._Dsn = Value
        End Set
    End Property

    Public Property Ubicacion() As Decimal
        Get
            Return Me._Ubicacion
        End Get
        Set(ByVal Value As Decimal)
            Me._Ubicacion = Value
        End Set
    End Property

    Public Property Pais() As Decimal
        Get
            Return Me._Pais
        End Get
        Set(ByVal Value As Decimal)
            Me._Pais = Value
        End Set
    End Property

    Public Property Motor() As String
        Get
            Return Me._Motor
        End Get
        Set(ByVal Value As String)
            Me._Motor = Value
        End Set
    End Property

    Public Property Proveedor() As String
        Get
            Return Me._Proveedor
        End Get
        Set(ByVal Value As String)
            Me._Proveedor = Value
        End Set
    End Property

    Public Property SeguridadIntegrada() As String
        Get
            Return Me._SeguridadIntegrada
        End Get
        Set(ByVal Value As String)
            Me._SeguridadIntegrada = Value
        End Set
    End Property

    Public Property SeguridadPersistente() As String
        Get
            Return Me._SeguridadPersistente
        End Get
        Set(ByVal Value As String)
            Me._SeguridadPersistente = Value
        End Set
    End Property

    Public Property Loginbd() As String
        Get
            Return Me._Loginbd
        End Get
        Set(ByVal Value As String)
            Me._Loginbd = Value
        End Set
    End Property

    Public Property Passwordbd() As String
        Get
            Return Me._Passwordbd
        End Get
        Set(ByVal Value As String)
            Me._Passwordbd = Value
        End Set
    End Property

    Public Property Despachos() As Integer
        Get
            Return Me._Despachos
        End Get
        Set(ByVal Value As Integer)
            Me._Despachos = Value
        End Set
    End Property

    Public Property ActualizacionCostoMercancia() As Integer
        Get
            Return Me._ActualizacionCostoMercancia
        End Get
        Set(ByVal Value As Integer)
            Me._ActualizacionCostoMercancia = Value
        End Set
    End Property

    Public Property ActividadEconomica() As String
        Get
            Return Me._ActividadEconomica
        End Get
        Set(ByVal Value As String)
            Me._ActividadEconomica = Value
        End Set
    End Property

    Public Property CodigoDepartamento() As String
        Get
            Return Me._CodigoDepartamento
        End Get
        Set(ByVal Value As String)
            Me._CodigoDepartamento = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return Me._Email
        End Get
        Set(ByVal Value As String)
            Me._Email = Value
        End Set
    End Property

    Public Property WsPedidosClientes() As Integer
        Get
            Return Me._WsPedidosClientes
        End Get
        Set(ByVal Value As Integer)
            Me._WsPedidosClientes = Value
        End Set
    End Property

    Public Property WsOrdenesCompras() As Integer
        Get
            Return Me._WsOrdenesCompras
        End Get
        Set(ByVal Value As Integer)
            Me._WsOrdenesCompras = Value
        End Set
    End Property

    Public Property PBVCompras() As Integer
        Get
            Return Me._PBVCompras
        End Get
        Set(ByVal Value As Integer)
            Me._PBVCompras = Value
        End Set
    End Property
#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Returns at once; the outcome of the build is reported only through the events and message
    ''' boxes on the worker thread.
    ''' </summary>
    Public Sub IniciarSubproceso()
        thr = New Threading.Thread(AddressOf Iniciar)
        thr.Start()
    End Sub

    ''' <summary>
    ''' Requires an earlier IniciarSubproceso, since thr is Nothing before it. A thread that is not
    ''' exactly in the Running state, such as one not yet started, finished or waiting, is left
    ''' alone.
    ''' </summary>
    Public Sub DetenerSubproceso()
        If thr.ThreadState = Threading.ThreadState.Running Then
            thr.Abort()
        End If
    End Sub

    ''' <summary>
    ''' The existing database is dropped before it is created, so running this for a code that
    ''' already has a database empties it. Errors are shown in a message box and not rethrown, and
    ''' Iniciar stops when the database was not created.
    ''' </summary>
    Public Sub CrearBD(ByVal Ruta As String, ByVal BD As String)
        bdCreada = False
        ' Ruta is only checked for existence here; Iniciar reads the script itself later.
        If Not (File.Exists(Ruta) = True) Then
            MsgBox("File does not exist.")
        Else
            Try

                Dim LConn As String = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
                conexion = New SqlConnection(ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString())
                conexion.Open()
                Dim sqlTexto As String = "IF EXISTS (SELECT * FROM master..sysdatabases WHERE Name = '" & BD & "')" & vbNewLine & "DROP DATABASE " & BD & vbNewLine & "CREATE DATABASE" & BD
                ' Brackets the name and doubles any closing bracket, so BD "GM]x" becomes [GM]]x];
                ' the name can then appear in DROP and CREATE, where a parameter cannot be used.
                Dim nombreSeguro As String = "[" & Replace(BD, "]", "]]") & "]"
                comando = New SqlCommand("IF EXISTS (SELECT * FROM master..sysdatabases WHERE Name = @nombre)" & vbNewLine & "DROP DATABASE " & nombreSeguro & vbNewLine & "CREATE DATABASE " & nombreSeguro, conexion)
                ' The existence test compares the raw name through a parameter, while the DDL uses
                ' the bracketed form.
                comando.Parameters.AddWithValue("@nombre", BD)
                ' If the DROP or CREATE fails, for example while other connections still use the
                ' old database, the exception skips the line that sets bdCreada to True.
                comando.ExecuteNonQuery()
                bdCreada = True
            Catch e As Exception
                MsgBox(String.Format("Exeception occured: {0}", e.Message))
            Finally
                ' Closes on both success and failure; the Nothing check covers a failing
                ' constructor on the first call, when the field has never been assigned.
                If conexion IsNot Nothing Then conexion.Close()
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Builds the connection string for one company database, taking the server from the Servidor
    ''' app setting and using BD as the catalog. Integrated Security=True makes SqlClient log in
    ''' with the Windows identity of the process.
    ''' </summary>
    Public Function ArmarCadena(ByVal BD As String) As String
        Dim LConn As String = "Data Source=" & ConfigurationManager.AppSettings("Servidor").ToString() & ";Initial Catalog=" & BD & ";Integrated Security=True;User Id=sa; password=YOUR_PASSWORD;"
        Return LConn

    End Function

    ''' <summary>
    ''' The order matters: the database must exist before Conn can open it, the script is split
    ''' before any piece runs so the total can be announced, and the control10 row goes in last
    ''' inside the same transaction.
    ''' </summary>
    Private Sub Iniciar()

        Dim Control As New ControlMes
        Dim contador As Integer = 0

        ' The script path is passed only for the existence check, and the database name is "GM"
        ' followed by Codigo.
        CrearBD(AppDomain.CurrentDomain.BaseDirectory + "db.sql", "GM" & Me.Codigo)
        If Not bdCreada Then Return
        Dim LConn As String = ArmarCadena("GM" & Me.Codigo)
        ' The connection object is only created here; it is opened inside the Try below.
        Conn = New SqlConnection(LConn)


        Dim FileStream1 As New FileStream(System.AppDomain.CurrentDomain.BaseDirectory + "db.sql", FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim Archivo As New StreamReader(FileStream1)
        Dim Leer As String = Archivo.ReadToEnd
        Archivo.Close()
        ' Splits the script at each line that starts with GO, ignoring case, because GO separates
        ' batches for tools and is not T-SQL that ExecuteNonQuery accepts. A script with two GO
        ' lines gives three pieces, the last being whatever follows the final GO.
        Dim Query As String() = System.Text.RegularExpressions.Regex.Split(Leer, "^GO", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline)
        Dim total As Integer = Query.Length
        ' Lets a listener size a progress display before any piece runs.
        RaiseEvent ProcesoIniciado(total)

        ' Saves the company row in the main database before the script runs and outside its
        ' transaction, so a later rollback leaves that row in place.
        Insertar()

        Try
            If Conn.State = ConnectionState.Closed Then Conn.Open()
            ' All pieces and the control10 row share this transaction, so changes to the new
            ' database either commit together or roll back together at the first SqlException in a
            ' piece.
            Dim myTrans As SqlTransaction = Conn.BeginTransaction()
            Dim cmdCreate As SqlCommand = Conn.CreateCommand()
            cmdCreate.Connection = Conn
            cmdCreate.Transaction = myTrans

            Dim sentencia As String
            Dim i As Integer = 0
            For Each sentencia In Query
                ' Empty pieces, such as the one before a GO on the first line, are skipped but
                ' still counted in progress.
                If sentencia.Length > 0 Then
                    cmdCreate.CommandText = sentencia
                    cmdCreate.CommandType = CommandType.Text

                    Try
                        cmdCreate.ExecuteNonQuery()

                    Catch sqlex As SqlException
                        ' Rolls back, shows the error and returns without raising Finalizado; the
                        ' outer Finally still closes Conn.
                        myTrans.Rollback()
                        MsgBox(sqlex.ToString())
                        Return
                    End Try
                End If
                ' Raised for every piece, whether skipped or run, so with three pieces listeners
                ' receive 0, 1 and 2.
                RaiseEvent ActualizarInfo(i)
                i += 1

            Next

            ' Records the starting period in the new database; it reuses cmdCreate, so it joins
            ' myTrans.
            Dim sentenciacontrol As String = "INSERT INTO control10 (mes,ano,version,anomescomienzo)VALUES (@mes, @ano, @version, @anomescomienzo)"
            cmdCreate.CommandText = sentenciacontrol
            cmdCreate.CommandType = CommandType.Text
            'Control
            cmdCreate.Parameters.AddWithValue("mes", Me.Mes)
            cmdCreate.Parameters.AddWithValue("ano", Me.Año)
            cmdCreate.Parameters.AddWithValue("version", "1")
            ' Joined as strings with no padding, so a one-digit Mes stays one digit and the caller
            ' decides the width.
            cmdCreate.Parameters.AddWithValue("anomescomienzo", Me.Año & Me.Mes)
            cmdCreate.ExecuteNonQuery()
            myTrans.Commit()
        Catch sql As SqlException
            ' Covers failures of the open, the control10 insert or the commit; work that was not
            ' committed is not applied once Conn is closed in Finally.
            MsgBox(sql.ToString())
            Return
        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try


        ' Reached only after a successful commit.
        RaiseEvent Finalizado()

    End Sub
#End Region

#Region "Metodos Transaccionales"
    ''' <summary>
    ''' Adds one new row from the current field values and saves it at once, taking the key from the
    ''' Codigo field and using MiConnectionString2, the same main database CrearBD connects to.
    ''' </summary>
    Public Sub Insertar()
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .AddNew()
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
            ' Always "1" on insert, whatever the field holds.
            .Tempario_default = "1"
            .Dsn = _Dsn
            .Ubicacion = _Ubicacion
            .Pais = _Pais
            .Motor = CDec(_Motor)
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
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Loads the row by the Codigo argument and overwrites every column except the key with the
    ''' fields. Fields never set since construction are written as Nothing, so calling CargarBanco
    ''' first keeps values such as Tempario_default that have no property.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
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
            .Motor = CDec(_Motor)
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
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads by key, flags the row as deleted, and Save then sends the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the key lookup loaded at least one row.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        _empresa.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
        _empresa.LoadByPrimaryKey(Codigo)
        If _empresa.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sorted by nombre ascending in the query; ToTable returns a new DataTable copied from the
    ''' default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .Query.AddOrderBy("nombre", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Substring match: the value is wrapped in % for LIKE, so "12" matches "012" and "120", and
    ''' any % or _ in the input also acts as a wildcard.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .Where.CODIGO_EMP.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO_EMP.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO_EMP", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Same substring LIKE as ListarPorCodigo, but on nombre and sorted by it.
    ''' </summary>
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .Where.Nombre.Value = String.Format("%{0}%", Nombre)
            .Where.Nombre.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("nombre", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Prefix match: "A" becomes "A%", so only names starting with A are returned. Unlike the other
    ''' list methods, it returns DefaultView.Table, the loaded table itself rather than a copy.
    ''' </summary>
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .Where.Nombre.Value = String.Format("{0}%", Nombre)
            .Where.Nombre.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("nombre", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Loads the row whose code equals Codigo and copies every column into the fields, so the
    ''' properties and Modificar then work on that company.
    ''' </summary>
    Public Sub CargarBanco(ByVal Codigo As String)
        Dim _empresa As New CapaDatos.TBLEMPRESAS
        With _empresa
            .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString2").ToString()
            .Where.CODIGO_EMP.Value = Codigo
            .Where.CODIGO_EMP.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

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
            ' The only place _Tempario_default is filled, which lets Modificar write the stored
            ' value back unchanged.
            _Tempario_default = .Tempario_default
            _Dsn = .Dsn
            _WsPedidosClientes = .Wspedidosclientes
            _WsOrdenesCompras = .Wsordenescompras
            _PBVCompras = .PBVCompras
            _Ubicacion = .Ubicacion
            _Pais = .Pais
            ' Converts the decimal column back to text for the _Motor field.
            _Motor = CStr(.Motor)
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

        End With
    End Sub

#End Region


End Class
