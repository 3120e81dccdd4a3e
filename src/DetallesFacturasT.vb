' Keeps the column values of one detail row in private fields behind plain properties, and moves
' them between those fields and the database along two paths. Methods ending in T build
' parameterized ADO.NET SQL against a table whose name the caller passes. Each of them opens a
' fresh connection from the MiConnectionString setting and uses no transaction. The other methods
' go through the dOOdads entity TBLDETALLESFACTURASTMP and wrap their writes in a Transacciones
' unit, which is confirmed on success or cancelled, with the exception rethrown, on failure. Rows
' are located by the NUMERO, REFERENCIA and DIVISION triple, and IDs queued with
' AgregarDetalleEliminar are deleted later, in one batch, by Eliminar.
Imports System.Web
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Text
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesFacturasT 
      ''' <summary>
      ''' Filled only by the two single-row loaders. Neither insert writes it, and the updates and
      ''' single-line deletes locate rows by NUMERO, REFERENCIA and DIVISION rather than by this ID.
      ''' </summary>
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
      ''' Pending deletions: holds the Integer IDs passed to AgregarDetalleEliminar until Eliminar
      ''' removes those rows and empties it. It is created with the instance, so it is never
      ''' Nothing.
      ''' </summary>
      Private _DetallesEliminados As New Collection
   Public Sub New()
   End Sub
   ''' <summary>
   ''' Returns the live collection, not a copy, so a caller that adds or removes items changes what
   ''' Eliminar will delete.
   ''' </summary>
   Public ReadOnly Property DetallesEliminados() As Collection
      Get
         Return Me._DetallesEliminados
      End Get
   End Property
   ''' <summary>
   ''' Only queues the ID; nothing touches the database until Eliminar runs. The collection is
   ''' keyless, so adding the same ID twice queues it twice.
   ''' </summary>
   Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
      Me._DetallesEliminados.Add(Id)
   End Sub
   Public Property Id() As Integer
      Get
         Return Me._Id
      End Get
      Set(ByVal Value As Integer)
         Me._Id = Value
      End Set
   End Property

   Public Property Numero() As String
      Get
         Return Me._Numero
      End Get
      Set(ByVal Value As String)
         Me._Numero = Value
      End Set
   End Property

   Public Property Referencia() As String
      Get
         Return Me._Referencia
      End Get
      Set(ByVal Value As String)
         Me._Referencia = Value
      End Set
   End Property

   Public Property Descripcion() As String
      Get
         Return Me._Descripcion
      End Get
      Set(ByVal Value As String)
         Me._Descripcion = Value
      End Set
   End Property

   Public Property Valor() As Decimal
      Get
         Return Me._Valor
      End Get
      Set(ByVal Value As Decimal)
         Me._Valor = Value
      End Set
   End Property

   Public Property Cantidad() As Decimal
      Get
         Return Me._Cantidad
      End Get
      Set(ByVal Value As Decimal)
         Me._Cantidad = Value
      End Set
   End Property

   Public Property Descuento() As Decimal
      Get
         Return Me._Descuento
      End Get
      Set(ByVal Value As Decimal)
         Me._Descuento = Value
      End Set
   End Property

   Public Property TarifaIva() As Decimal
      Get
         Return Me._TarifaIva
      End Get
      Set(ByVal Value As Decimal)
         Me._TarifaIva = Value
      End Set
   End Property

   Public Property NumeroRemision() As String
      Get
         Return Me._NumeroRemision
      End Get
      Set(ByVal Value As String)
         Me._NumeroRemision = Value
      End Set
   End Property

   Public Property Ensamblado() As Integer
      Get
         Return Me._Ensamblado
      End Get
      Set(ByVal Value As Integer)
         Me._Ensamblado = Value
      End Set
   End Property

   Public Property Anulado() As Integer
      Get
         Return Me._Anulado
      End Get
      Set(ByVal Value As Integer)
         Me._Anulado = Value
      End Set
   End Property

   Public Property NumeroPedido() As String
      Get
         Return Me._NumeroPedido
      End Get
      Set(ByVal Value As String)
         Me._NumeroPedido = Value
      End Set
   End Property

   Public Property Ccostos() As String
      Get
         Return Me._Ccostos
      End Get
      Set(ByVal Value As String)
         Me._Ccostos = Value
      End Set
   End Property

   Public Property UnidadMedida() As String
      Get
         Return Me._UnidadMedida
      End Get
      Set(ByVal Value As String)
         Me._UnidadMedida = Value
      End Set
   End Property

   Public Property Serie() As String
      Get
         Return Me._Serie
      End Get
      Set(ByVal Value As String)
         Me._Serie = Value
      End Set
   End Property

   Public Property Dolares() As Decimal
      Get
         Return Me._Dolares
      End Get
      Set(ByVal Value As Decimal)
         Me._Dolares = Value
      End Set
   End Property

   Public Property CodigoProd() As String
      Get
         Return Me._CodigoProd
      End Get
      Set(ByVal Value As String)
         Me._CodigoProd = Value
      End Set
   End Property

   Public Property PlanProd() As String
      Get
         Return Me._PlanProd
      End Get
      Set(ByVal Value As String)
         Me._PlanProd = Value
      End Set
   End Property
   Public Property DescripcionDos() As String
         Get
            Return Me._DescripcionDos
         End Get
         Set(ByVal Value As String)
            Me._DescripcionDos = Value
         End Set
   End Property

   Public Property Base() As Integer
      Get
         Return Me._Base
      End Get
      Set(ByVal Value As Integer)
         Me._Base = Value
      End Set
   End Property

   Public Property Mitad() As Integer
      Get
         Return Me._Mitad
      End Get
      Set(ByVal Value As Integer)
         Me._Mitad = Value
      End Set
   End Property

   Public Property Division() As Integer
      Get
         Return Me._Division
      End Get
      Set(ByVal Value As Integer)
         Me._Division = Value
      End Set
   End Property

   Public Property Personas() As Decimal
      Get
         Return Me._Personas
      End Get
      Set(ByVal Value As Decimal)
         Me._Personas = Value
      End Set
   End Property

   Public Property Impreso() As Integer
      Get
         Return Me._Impreso
      End Get
      Set(ByVal Value As Integer)
         Me._Impreso = Value
      End Set
   End Property
   ''' <summary>
   ''' Appends the current field values as a new row of NombreTabla. The column list and the VALUES
   ''' placeholder list are written in the same order, and every placeholder gets a typed parameter
   ''' below. Adding a column therefore means changing the field, both lists and the parameter block
   ''' together. ID is not in the list, so _Id is neither sent nor refreshed by this insert.
   ''' </summary>
   Public Sub InsertarDetalleT(ByVal NombreTabla As String)
      Dim oSqlCommand As New SqlCommand()
      Dim sSql As String
      Dim sbComando As New StringBuilder()
      ' A table name cannot be passed as a SQL parameter, so it is concatenated into the command
      ' text while every value goes through a parameter.
      sbComando.Append("INSERT INTO " & NombreTabla)
      sbComando.Append("( ")
      sbComando.Append("NUMERO,")
      sbComando.Append("REFERENCIA,")
      sbComando.Append("DESCRIPCION,")
      sbComando.Append("VALOR,")
      sbComando.Append("CANTIDAD,")
      sbComando.Append("DESCUENTO,")
      sbComando.Append("TARIFAIVA,")
      sbComando.Append("NUMEROREMISION,")
      sbComando.Append("ENSAMBLADO,")
      sbComando.Append("ANULADO,")
      sbComando.Append("NUMEROPEDIDO,")
      sbComando.Append("CCOSTOS,")
      sbComando.Append("UNIDADMEDIDA,")
      sbComando.Append("SERIE,")
      sbComando.Append("DOLARES,")
      sbComando.Append("CODIGOPROD,")
      sbComando.Append("PLANPROD,")
      sbComando.Append("DESCRIPCIONDOS,")
      sbComando.Append("BASE,")
      sbComando.Append("MITAD,")
      sbComando.Append("DIVISION,")
      sbComando.Append("PERSONAS,")
      sbComando.Append("IMPRESO")
      sbComando.Append(") ")
      sbComando.Append(" VALUES ")
      sbComando.Append("( ")
      sbComando.Append("@NUMERO,")
      sbComando.Append("@REFERENCIA,")
      sbComando.Append("@DESCRIPCION,")
      sbComando.Append("@VALOR,")
      sbComando.Append("@CANTIDAD,")
      sbComando.Append("@DESCUENTO,")
      sbComando.Append("@TARIFAIVA,")
      sbComando.Append("@NUMEROREMISION,")
      sbComando.Append("@ENSAMBLADO,")
      sbComando.Append("@ANULADO,")
      sbComando.Append("@NUMEROPEDIDO,")
      sbComando.Append("@CCOSTOS,")
      sbComando.Append("@UNIDADMEDIDA,")
      sbComando.Append("@SERIE,")
      sbComando.Append("@DOLARES,")
      sbComando.Append("@CODIGOPROD,")
      sbComando.Append("@PLANPROD,")
      sbComando.Append("@DESCRIPCIONDOS,")
      sbComando.Append("@BASE,")
      sbComando.Append("@MITAD,")
      sbComando.Append("@DIVISION,")
      sbComando.Append("@PERSONAS,")
      sbComando.Append("@IMPRESO")
      sbComando.Append(") ")
      sSql = sbComando.ToString()
      ' The connection is opened before the Using blocks start. Those blocks then dispose both the
      ' command and the connection when the insert finishes or throws.
      Dim oSqlConnection As New SqlConnection()
      ' The connection string is read afresh on every call. If the MiConnectionString entry were
      ' absent, ConnectionStrings would return Nothing and the ToString call would throw before
      ' any SQL runs.
      oSqlConnection.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
      oSqlConnection.Open()
      Using oSqlConnection
         Using oSqlCommand
            With oSqlCommand
               .Connection = oSqlConnection
               .CommandType = CommandType.Text
               .CommandText = sSql
               ' NUMERO is bound as fixed-length Char here and in every other query in this class,
               ' while the other text columns are VarChar.
               .Parameters.Add("@NUMERO",SqlDbType.Char).Value= Me._Numero
               .Parameters.Add("@REFERENCIA",SqlDbType.VarChar).Value= Me._Referencia
               .Parameters.Add("@DESCRIPCION",SqlDbType.VarChar).Value= Me._Descripcion
               .Parameters.Add("@VALOR",SqlDbType.Decimal).Value= Me._Valor
               .Parameters.Add("@CANTIDAD",SqlDbType.Decimal).Value= Me._Cantidad
               .Parameters.Add("@DESCUENTO",SqlDbType.Decimal).Value= Me._Descuento
               .Parameters.Add("@TARIFAIVA",SqlDbType.Decimal).Value= Me._TarifaIva
               .Parameters.Add("@NUMEROREMISION",SqlDbType.VarChar).Value= Me._NumeroRemision
               .Parameters.Add("@ENSAMBLADO",SqlDbType.Int).Value= Me._Ensamblado
               .Parameters.Add("@ANULADO",SqlDbType.Int).Value= Me._Anulado
               .Parameters.Add("@NUMEROPEDIDO",SqlDbType.VarChar).Value= Me._NumeroPedido
               .Parameters.Add("@CCOSTOS",SqlDbType.VarChar).Value= Me._Ccostos
               .Parameters.Add("@UNIDADMEDIDA",SqlDbType.VarChar).Value= Me._UnidadMedida
               .Parameters.Add("@SERIE",SqlDbType.VarChar).Value= Me._Serie
               .Parameters.Add("@DOLARES",SqlDbType.Decimal).Value= Me._Dolares
               .Parameters.Add("@CODIGOPROD",SqlDbType.VarChar).Value= Me._CodigoProd
               .Parameters.Add("@PLANPROD",SqlDbType.VarChar).Value= Me._PlanProd
               .Parameters.Add("@DESCRIPCIONDOS",SqlDbType.VarChar).Value= Me._DescripcionDos
               .Parameters.Add("@BASE",SqlDbType.Int).Value= Me._Base
               .Parameters.Add("@MITAD",SqlDbType.Int).Value= Me._Mitad
               .Parameters.Add("@DIVISION",SqlDbType.Int).Value= Me._Division
               .Parameters.Add("@PERSONAS",SqlDbType.Decimal).Value= Me._Personas
               .Parameters.Add("@IMPRESO",SqlDbType.Int).Value= Me._Impreso
               ' Runs outside any transaction, so the row stands as soon as this returns. Any
               ' database error propagates to the caller after the Using blocks dispose the
               ' objects.
               .ExecuteNonQuery()
            End With
         End Using
      End Using
   End Sub
   ''' <summary>
   ''' Overwrites every column of the row found by the arguments with the current field values. The
   ''' arguments are the key the row has now, and the fields hold the new values, so the key itself
   ''' can change. For example, with the field Numero set to "A2" and the argument Numero "A1", the
   ''' row stored under A1 is rewritten with A2. If no row matches, nothing is affected and no error
   ''' is raised.
   ''' </summary>
   Public Sub ModificarT(ByVal NombreTabla As String,ByVal Referencia As String, ByVal Numero As String,ByVal Division As Integer)
      Dim oSqlCommand As New SqlCommand()
      Dim sSql As String
      Dim sbComando As New StringBuilder()
      sbComando.Append("UPDATE " & NombreTabla)
      sbComando.Append(" SET  ")
      sbComando.Append("NUMERO=@NUMERO,")
      sbComando.Append("REFERENCIA=@REFERENCIA,")
      sbComando.Append("DESCRIPCION=@DESCRIPCION,")
      sbComando.Append("VALOR=@VALOR,")
      sbComando.Append("CANTIDAD=@CANTIDAD,")
      sbComando.Append("DESCUENTO=@DESCUENTO,")
      sbComando.Append("TARIFAIVA=@TARIFAIVA,")
      sbComando.Append("NUMEROREMISION=@NUMEROREMISION,")
      sbComando.Append("ENSAMBLADO=@ENSAMBLADO,")
      sbComando.Append("ANULADO=@ANULADO,")
      sbComando.Append("NUMEROPEDIDO=@NUMEROPEDIDO,")
      sbComando.Append("CCOSTOS=@CCOSTOS,")
      sbComando.Append("UNIDADMEDIDA=@UNIDADMEDIDA,")
      sbComando.Append("SERIE=@SERIE,")
      sbComando.Append("DOLARES=@DOLARES,")
      sbComando.Append("CODIGOPROD=@CODIGOPROD,")
      sbComando.Append("PLANPROD=@PLANPROD,")
      sbComando.Append("DESCRIPCIONDOS=@DESCRIPCIONDOS,")
      sbComando.Append("BASE=@BASE,")
      sbComando.Append("MITAD=@MITAD,")
      sbComando.Append("DIVISION=@DIVISION,")
      sbComando.Append("PERSONAS=@PERSONAS,")
      sbComando.Append("IMPRESO=@IMPRESO")
      sbComando.Append(" WHERE ")
      ' The W-prefixed parameters keep the lookup key apart from the same-named SET values. This
      ' is what lets DIVISION or NUMERO be updated while still matching on the old value.
      sbComando.Append("NUMERO=@WNUMERO ")
      sbComando.Append("AND ")
      sbComando.Append("REFERENCIA=@WREFERENCIA ")
      sbComando.Append("AND ")
      sbComando.Append("DIVISION=@WDIVISION")
      sSql = sbComando.ToString()
      Dim oSqlConnection As New SqlConnection()
      oSqlConnection.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
      oSqlConnection.Open()
      Using oSqlConnection
         Using oSqlCommand
            With oSqlCommand
               .Connection = oSqlConnection
               .CommandType = CommandType.Text
               .CommandText = sSql
               .Parameters.Add("@NUMERO",SqlDbType.Char).Value= Me._Numero
               .Parameters.Add("@REFERENCIA",SqlDbType.VarChar).Value= Me._Referencia
               .Parameters.Add("@DESCRIPCION",SqlDbType.VarChar).Value= Me._Descripcion
               .Parameters.Add("@VALOR",SqlDbType.Decimal).Value= Me._Valor
               .Parameters.Add("@CANTIDAD",SqlDbType.Decimal).Value= Me._Cantidad
               .Parameters.Add("@DESCUENTO",SqlDbType.Decimal).Value= Me._Descuento
               .Parameters.Add("@TARIFAIVA",SqlDbType.Decimal).Value= Me._TarifaIva
               .Parameters.Add("@NUMEROREMISION",SqlDbType.VarChar).Value= Me._NumeroRemision
               .Parameters.Add("@ENSAMBLADO",SqlDbType.Int).Value= Me._Ensamblado
               .Parameters.Add("@ANULADO",SqlDbType.Int).Value= Me._Anulado
               .Parameters.Add("@NUMEROPEDIDO",SqlDbType.VarChar).Value= Me._NumeroPedido
               .Parameters.Add("@CCOSTOS",SqlDbType.VarChar).Value= Me._Ccostos
               .Parameters.Add("@UNIDADMEDIDA",SqlDbType.VarChar).Value= Me._UnidadMedida
               .Parameters.Add("@SERIE",SqlDbType.VarChar).Value= Me._Serie
               .Parameters.Add("@DOLARES",SqlDbType.Decimal).Value= Me._Dolares
               .Parameters.Add("@CODIGOPROD",SqlDbType.VarChar).Value= Me._CodigoProd
               .Parameters.Add("@PLANPROD",SqlDbType.VarChar).Value= Me._PlanProd
               .Parameters.Add("@DESCRIPCIONDOS",SqlDbType.VarChar).Value= Me._DescripcionDos
               .Parameters.Add("@BASE",SqlDbType.Int).Value= Me._Base
               .Parameters.Add("@MITAD",SqlDbType.Int).Value= Me._Mitad
               .Parameters.Add("@DIVISION",SqlDbType.Int).Value= Me._Division
               .Parameters.Add("@PERSONAS",SqlDbType.Decimal).Value= Me._Personas
               .Parameters.Add("@IMPRESO",SqlDbType.Int).Value= Me._Impreso
               ' These three come from the method arguments, not from the fields.
               .Parameters.Add("@WNUMERO",SqlDbType.Char).Value= Numero
               .Parameters.Add("@WREFERENCIA",SqlDbType.VarChar).Value= Referencia
               .Parameters.Add("@WDIVISION",SqlDbType.Int).Value= Division
               .ExecuteNonQuery()
            End With
         End Using
      End Using
   End Sub
   ''' <summary>
   ''' Returns every row of NombreTabla whose NUMERO matches, as a DataTable filled through a
   ''' SqlDataAdapter. The DataSet table is named after NombreTabla, and the same name is used to
   ''' fetch it back at the end.
   ''' </summary>
   Public Function CargarDetallesT(ByVal NombreTabla As String,ByVal Numero As String) As System.Data.DataTable
      Dim sSql As String
      sSql = "SELECT * FROM " & NombreTabla & " WHERE NUMERO=@NUMERO"
	  Dim oSqlConnection As SqlConnection
	  Dim sConnection As String
	  sConnection = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
	  oSqlConnection = New SqlConnection()
	  oSqlConnection.ConnectionString = sConnection
	  oSqlConnection.Open()
	  
	  Dim oSqlCommand As SqlCommand
	  Dim oDataAdapter As SqlDataAdapter
	  Dim sCommand As String = sSql
	  Dim oDataSet As DataSet
	  
	  oDataSet = New DataSet()
	  oDataAdapter = New SqlDataAdapter()
	  oSqlCommand = New SqlCommand()
	  With oSqlCommand
	  .Connection = oSqlConnection
	  .CommandText = sCommand
	  ' Allows 120 seconds for the query instead of the SqlCommand default of 30.
	  .CommandTimeout = 120
	  .Parameters.Add("@NUMERO",SqlDbType.Char).Value= Numero
	  End With
	  oDataAdapter.SelectCommand = oSqlCommand
	  ' Disposal happens in Finally, so the connection is released even when Fill throws. The
	  ' returned table stays usable afterwards because Fill copies the rows into memory.
	  Try
	  oDataAdapter.Fill(oDataSet,NombreTabla)
	  Finally
	  oDataAdapter.Dispose()
	  oSqlCommand.Dispose()
	  oSqlConnection.Dispose()
	  End Try
	  ' No ORDER BY is given, so the row order is whatever the server returns, unlike the ID
	  ' ordering used by CargarDetalles.
	  Return oDataSet.Tables(NombreTabla)
   End Function
   ''' <summary>
   ''' Loads one row into the fields, matched on NUMERO, REFERENCIA and DIVISION. Each matching row
   ''' is read in turn and overwrites all fields, so with several matches the last one read wins.
   ''' With none, the fields keep their previous values.
   ''' </summary>
   Public Sub CargarDetalleT(ByVal NombreTabla As String,ByVal Referencia As String,ByVal Numero As String,ByVal Division As Integer)
      Dim sSql As String
      ' Uses the same three-column key as ModificarT and EliminarLineaT.
      sSql = "Select * From " & NombreTabla & " WHERE NUMERO=@NUMERO AND REFERENCIA=@REFERENCIA AND DIVISION=@DIVISION"
      Dim sConnection As String = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
      Using oSqlConnection As New SqlConnection(sConnection)
         oSqlConnection.Open()
         Using oSqlCommand As New SqlCommand(sSql, oSqlConnection)
            oSqlCommand.Parameters.Add("@NUMERO",SqlDbType.Char).Value= Numero
            oSqlCommand.Parameters.Add("@REFERENCIA",SqlDbType.VarChar).Value= Referencia
            oSqlCommand.Parameters.Add("@DIVISION",SqlDbType.Int).Value= Division
            ' The reader is typed as Object, so HasRows, Read and Item are bound late at run time,
            ' and each column value is converted implicitly to the field's type when it is
            ' assigned.
            Dim oDataReader As Object = oSqlCommand.ExecuteReader()
         Try
            If oDataReader.HasRows Then
         While oDataReader.Read()
               ' Unlike the inserts, this loader does set _Id, from the ID column.
               Me._Id = oDataReader.Item("ID")
               Me._Numero = oDataReader.Item("NUMERO")
               Me._Referencia = oDataReader.Item("REFERENCIA")
               Me._Descripcion = oDataReader.Item("DESCRIPCION")
               Me._Valor = oDataReader.Item("VALOR")
               Me._Cantidad = oDataReader.Item("CANTIDAD")
               Me._Descuento = oDataReader.Item("DESCUENTO")
               Me._TarifaIva = oDataReader.Item("TARIFAIVA")
               Me._NumeroRemision = oDataReader.Item("NUMEROREMISION")
               Me._Ensamblado = oDataReader.Item("ENSAMBLADO")
               Me._Anulado = oDataReader.Item("ANULADO")
               Me._NumeroPedido = oDataReader.Item("NUMEROPEDIDO")
               Me._Ccostos = oDataReader.Item("CCOSTOS")
               Me._UnidadMedida = oDataReader.Item("UNIDADMEDIDA")
               Me._Serie = oDataReader.Item("SERIE")
               Me._Dolares = oDataReader.Item("DOLARES")
               Me._CodigoProd = oDataReader.Item("CODIGOPROD")
               Me._PlanProd = oDataReader.Item("PLANPROD")
               Me._DescripcionDos = oDataReader.Item("DESCRIPCIONDOS")
               Me._Base = oDataReader.Item("BASE")
               Me._Mitad = oDataReader.Item("MITAD")
               Me._Division = oDataReader.Item("DIVISION")
               Me._Personas = oDataReader.Item("PERSONAS")
               Me._Impreso = oDataReader.Item("IMPRESO")
         End While
            End If
         Finally
            ' The reader is disposed explicitly because it is not in a Using block. This runs
            ' before the command and connection Usings close.
            If oDataReader IsNot Nothing Then
               CType(oDataReader, IDisposable).Dispose()
            End If
         End Try
         End Using
         oSqlConnection.Close()
      End Using
   End Sub
   ''' <summary>
   ''' Adds the current field values as a new TBLDETALLESFACTURASTMP row through dOOdads, inside a
   ''' Transacciones unit started with IniciarNoConfirmado. Confirmar runs only after Save returns.
   ''' </summary>
   Public Sub InsertarDetalle()
      Dim utr As New Transacciones()
      utr.IniciarNoConfirmado()
      ' An exception from the save is caught here, ends in Cancelar and is rethrown to the
      ' caller.
      Try
      Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
      With mDetallesFacturasTmp
       ' AddNew starts an empty row in the entity, and each column is then copied from its field.
       ' ID is not assigned here.
       .AddNew
       .NUMERO=Me._Numero
       .REFERENCIA=Me._Referencia
       .DESCRIPCION=Me._Descripcion
       .VALOR=Me._Valor
       .CANTIDAD=Me._Cantidad
       .DESCUENTO=Me._Descuento
       .TARIFAIVA=Me._TarifaIva
       .NUMEROREMISION=Me._NumeroRemision
       .ENSAMBLADO=Me._Ensamblado
       .ANULADO=Me._Anulado
       .NUMEROPEDIDO=Me._NumeroPedido
       .CCOSTOS=Me._Ccostos
       .UNIDADMEDIDA=Me._UnidadMedida
       .SERIE=Me._Serie
       .DOLARES=Me._Dolares
       .CODIGOPROD=Me._CodigoProd
       .PLANPROD=Me._PlanProd
       .DESCRIPCIONDOS=Me._DescripcionDos
       .BASE=Me._Base
       .MITAD=Me._Mitad
       .DIVISION=Me._Division
       .PERSONAS=Me._Personas
       .IMPRESO=Me._Impreso
       .Save()
      End With
       utr.Confirmar()
      Catch ex As Exception
       utr.Cancelar()
       Throw
      End Try
   End Sub
   ''' <summary>
   ''' Returns every TBLDETALLESFACTURASTMP row with the given NUMERO, ordered by ID ascending, and
   ''' uses no transaction.
   ''' </summary>
   Public Function CargarDetalles(ByVal Numero As String) As System.Data.DataTable
      Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
      With mDetallesFacturasTmp
         .Where.NUMERO.Value=Numero
         .Where.NUMERO.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
         .Query.AddOrderBy("ID",WhereParameter.Dir.ASC)
         ' Load("AND") joins all Where conditions that were set with AND. Here there is only the
         ' NUMERO condition.
         .Query.Load("AND")
      End With
      ' ToTable copies the default view into a new DataTable, so the caller gets a table separate
      ' from the entity.
      Return (mDetallesFacturasTmp.DefaultView.ToTable())
   End Function
   ''' <summary>
   ''' Fills the fields from the TBLDETALLESFACTURASTMP row matched by all three key values, without
   ''' a transaction. The values copied are the ones the entity exposes after Load. Note that the
   ''' arguments take Referencia first, unlike EliminarLinea.
   ''' </summary>
   Public Sub CargarDetalle(ByVal Referencia As String,ByVal Numero As String,ByVal Division As Integer)
      Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
      With mDetallesFacturasTmp
        .Where.REFERENCIA.Value=Referencia
        .Where.REFERENCIA.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
        .Where.NUMERO.Value=Numero
        .Where.NUMERO.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
        .Where.DIVISION.Value=Division
        .Where.DIVISION.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
        .Query.Load("AND")
          ' This dOOdads loader also sets _Id, so a later Eliminar queue can be built from it.
          Me._Id=.ID
          Me._Numero=.NUMERO
          Me._Referencia=.REFERENCIA
          Me._Descripcion=.DESCRIPCION
          Me._Valor=.VALOR
          Me._Cantidad=.CANTIDAD
          Me._Descuento=.DESCUENTO
          Me._TarifaIva=.TARIFAIVA
          Me._NumeroRemision=.NUMEROREMISION
          Me._Ensamblado=.ENSAMBLADO
          Me._Anulado=.ANULADO
          Me._NumeroPedido=.NUMEROPEDIDO
          Me._Ccostos=.CCOSTOS
          Me._UnidadMedida=.UNIDADMEDIDA
          Me._Serie=.SERIE
          Me._Dolares=.DOLARES
          Me._CodigoProd=.CODIGOPROD
          Me._PlanProd=.PLANPROD
          Me._DescripcionDos=.DESCRIPCIONDOS
          Me._Base=.BASE
          Me._Mitad=.MITAD
          Me._Division=.DIVISION
          Me._Personas=.PERSONAS
          Me._Impreso=.IMPRESO
      End With
   End Sub
   ''' <summary>
   ''' Follows the same key rule as ModificarT: the arguments find the existing row, and the fields
   ''' supply the new values, which may include a new NUMERO, REFERENCIA or DIVISION. The load, the
   ''' column copies and Save run inside one Transacciones unit. Any exception cancels that unit and
   ''' is rethrown.
   ''' </summary>
   Public Sub Modificar(ByVal Referencia As String, ByVal Numero As String,ByVal Division As Integer)
      Dim utr As New Transacciones()
      utr.IniciarNoConfirmado()
      Try
         Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
         With mDetallesFacturasTmp
          .Where.REFERENCIA.Value=Referencia
          .Where.REFERENCIA.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
          .Where.NUMERO.Value=Numero
          .Where.NUMERO.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
          .Where.DIVISION.Value=Division
          .Where.DIVISION.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
          .Query.Load("AND")
          ' The assignments come after Load, so they overwrite the loaded row instead of being
          ' replaced by it.
          .NUMERO=Me._Numero
          .REFERENCIA=Me._Referencia
          .DESCRIPCION=Me._Descripcion
          .VALOR=Me._Valor
          .CANTIDAD=Me._Cantidad
          .DESCUENTO=Me._Descuento
          .TARIFAIVA=Me._TarifaIva
          .NUMEROREMISION=Me._NumeroRemision
          .ENSAMBLADO=Me._Ensamblado
          .ANULADO=Me._Anulado
          .NUMEROPEDIDO=Me._NumeroPedido
          .CCOSTOS=Me._Ccostos
          .UNIDADMEDIDA=Me._UnidadMedida
          .SERIE=Me._Serie
          .DOLARES=Me._Dolares
          .CODIGOPROD=Me._CodigoProd
          .PLANPROD=Me._PlanProd
          .DESCRIPCIONDOS=Me._DescripcionDos
          .BASE=Me._Base
          .MITAD=Me._Mitad
          .DIVISION=Me._Division
          .PERSONAS=Me._Personas
          .IMPRESO=Me._Impreso
          .Save()
         End With
         utr.Confirmar()
      Catch ex As Exception
          utr.Cancelar()
          Throw
      End Try
   End Sub
   ''' <summary>
   ''' Deletes every queued ID inside one Transacciones unit started with Iniciar, whereas the
   ''' insert and update start theirs with IniciarNoConfirmado.
   ''' </summary>
   Public Sub Eliminar()
      Dim utr As New Transacciones()
      utr.Iniciar()
      Dim sId As String
      Try
         ' The collection holds Integers but the loop variable is a String, so each ID is
         ' converted to String here and back with CInt below. For example, 57 becomes "57" and
         ' then 57 again.
         For Each sId In Me._DetallesEliminados
            Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
            With mDetallesFacturasTmp
             .LoadByPrimaryKey(CInt(sId))
             .MarkAsDeleted()
             .Save()
            End With
         Next
         ' Cleared only after every Save succeeds. If any deletion throws, the queue keeps all of
         ' its IDs, including ones already processed in this call, and a later call starts again
         ' from the first.
         Me._DetallesEliminados.Clear()
         utr.Confirmar()
      Catch ex As Exception
         utr.Cancelar()
         Throw
      End Try
   End Sub
   ''' <summary>
   ''' Deletes through dOOdads the row loaded by NUMERO, REFERENCIA and DIVISION, inside a
   ''' Transacciones unit. The argument order is Numero, Referencia, Division, while CargarDetalle
   ''' and Modificar take Referencia first.
   ''' </summary>
   Public Sub EliminarLinea(ByVal Numero As String,ByVal Referencia As String,ByVal Division As Integer)
      Dim utr As New Transacciones()
      utr.Iniciar()
      Try
      Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
      With mDetallesFacturasTmp
         .Where.NUMERO.Value=Numero
         .Where.NUMERO.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
         .Where.REFERENCIA.Value=Referencia
         .Where.REFERENCIA.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
         .Where.DIVISION.Value=Division
         .Where.DIVISION.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
         .Query.AddOrderBy("ID",WhereParameter.Dir.ASC)
         .Query.Load("AND")
       ' MarkAsDeleted is applied to what Load just brought in, and Save then writes the deletion
       ' inside the open unit.
       .MarkAsDeleted()
       .Save()
      End With
      utr.Confirmar()
      Catch ex As Exception
         utr.Cancelar()
         Throw
      End Try
   End Sub
''' <summary>
''' Deletes the rows of NombreTabla that match NUMERO, REFERENCIA and DIVISION in one DELETE
''' statement with no transaction. Several matches are all removed, and no match is not an error.
''' Its argument order matches EliminarLinea.
''' </summary>
Public Sub EliminarLineaT(ByVal NombreTabla As String, ByVal Numero As String, ByVal Referencia As String,ByVal Division As Integer)
    Dim oSqlCommand As New SqlCommand()
    Dim sSql As String
    Dim sbComando As New StringBuilder()
    Dim oSqlConnection As New SqlConnection()
        oSqlConnection.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        oSqlConnection.Open()
        sbComando.Append("Delete From " & NombreTabla & " where numero=@numero  and referencia=@REFERENCIA  AND DIVISION=@DIVISION")
        sSql = sbComando.ToString()
        Using oSqlConnection
            Using oSqlCommand
                With oSqlCommand
                 .Connection = oSqlConnection
                 .CommandType = CommandType.Text
                 .CommandText = sSql
                .Parameters.Add("@numero",SqlDbType.Char).Value= Numero
                .Parameters.Add("@REFERENCIA",SqlDbType.VarChar).Value= Referencia
                .Parameters.Add("@DIVISION",SqlDbType.Int).Value= Division
                .ExecuteNonQuery()
                End With
            End Using
        End Using
End Sub
''' <summary>
''' Removes every row of NombreTabla whose NUMERO matches, in a single statement that takes effect
''' immediately because no transaction is used.
''' </summary>
Public Sub EliminarTodosT(ByVal NombreTabla As String,ByVal Numero As String)
    Dim oSqlCommand As New SqlCommand()
    Dim sSql As String
    Dim sbComando As New StringBuilder()
    Dim oSqlConnection As New SqlConnection()
        oSqlConnection.ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()
        oSqlConnection.Open()
         sbComando.Append("Delete From " & NombreTabla & " where numero=@numero")
        sSql = sbComando.ToString()
        Using oSqlConnection
            Using oSqlCommand
                With oSqlCommand
                  .Connection = oSqlConnection
                  .CommandType = CommandType.Text
                  .CommandText = sSql
                 .Parameters.Add("@numero",SqlDbType.Char).Value= Numero
                 .ExecuteNonQuery()
                End With
            End Using
        End Using
End Sub
''' <summary>
''' Loads every TBLDETALLESFACTURASTMP row with the given NUMERO and deletes them all, inside one
''' Transacciones unit. An exception cancels the unit and is rethrown.
''' </summary>
Public Sub EliminarTodos(ByVal Numero As String)
   Dim utr As New Transacciones()
   utr.Iniciar()
   Try
      Dim mDetallesFacturasTmp As New TBLDETALLESFACTURASTMP()
      With mDetallesFacturasTmp
         .Where.NUMERO.Value=Numero
         .Where.NUMERO.Operator=MyGeneration.dOOdads.WhereParameter.Operand.Equal
         .Query.Load("AND")
         ' DeleteAll marks the loaded rows. Nothing is removed from the table until Save runs on
         ' the next line.
         .DeleteAll()
         .Save()
      End With
      utr.Confirmar()
   Catch ex As Exception
      utr.Cancelar()
      Throw
   End Try
End Sub

End Class
