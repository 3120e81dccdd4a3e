' Holds one invoice detail line in memory and moves it to and from the database. Most methods go
' through the dOOdads entity TBLDETALLESFACTURASR, which handles insert, load by key, update,
' delete and query by NUMERO. InsertarDetalleT and CargarDetallesT skip the entity and use ADO.NET
' directly against TBLDETALLESFACTURAS, with the "MiConnectionString" connection string from
' configuration. Callers set the properties before inserting or calling Modificar, and
' CargarDetalle fills them from a stored row. Deletions are deferred: ids are queued with
' AgregarDetalleEliminar and removed only when Eliminar runs, which then empties the queue.
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class DetallesFacturasR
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
    ''' <summary>
    ''' Queue of row ids waiting for Eliminar. It is a VB Collection, so it does not filter
    ''' duplicates, and each entry gets its own load, delete and save.
    ''' </summary>
    Private _DetallesEliminados As New Collection
    ''' <summary>
    ''' Returns the field's own collection object, so changes a caller makes to it change what
    ''' Eliminar will delete.
    ''' </summary>
    ReadOnly Property DetallesEliminados() As Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property
    ''' <summary>
    ''' Only records the id in memory. Nothing touches the database until Eliminar is called.
    ''' </summary>
    Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub
    ''' <summary>
    ''' Neither insert method nor Modificar reads this value. It is set by CargarDetalle or by the
    ''' caller, and Modificar takes its target id as an argument instead.
    ''' </summary>
    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property
    Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property
    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property
    Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal value As Decimal)
            _Valor = value
        End Set
    End Property
    Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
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
    Property TarifaIva() As Decimal
        Get
            Return _TarifaIva
        End Get
        Set(ByVal value As Decimal)
            _TarifaIva = value
        End Set
    End Property
    Property NumeroRemision() As String
        Get
            Return _NumeroRemision
        End Get
        Set(ByVal value As String)
            _NumeroRemision = value
        End Set
    End Property

    Property Ensamblado() As Integer
        Get
            Return _Ensamblado
        End Get
        Set(ByVal value As Integer)
            _Ensamblado = value
        End Set
    End Property
    Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Integer)
            _Anulado = value
        End Set
    End Property
    Property NumeroPedido() As String
        Get
            Return _NumeroPedido
        End Get
        Set(ByVal value As String)
            _NumeroPedido = value
        End Set
    End Property
    Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal value As String)
            _Ccostos = value
        End Set
    End Property
    Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal value As String)
            _UnidadMedida = value
        End Set
    End Property
    Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property
    Property Dolares() As Decimal
        Get
            Return _Dolares
        End Get
        Set(ByVal value As Decimal)
            _Dolares = value
        End Set
    End Property
    Property CodigoProd() As String
        Get
            Return _CodigoProd
        End Get
        Set(ByVal value As String)
            _CodigoProd = value
        End Set
    End Property
    Property PlanProd() As String
        Get
            Return _PlanProd
        End Get
        Set(ByVal value As String)
            _PlanProd = value
        End Set
    End Property
    Property DescripcionDos() As String
        Get
            Return _DescripcionDos
        End Get
        Set(ByVal value As String)
            _DescripcionDos = value
        End Set
    End Property
    Property Base() As Integer
        Get
            Return _Base
        End Get
        Set(ByVal value As Integer)
            _Base = value
        End Set
    End Property
    Property Mitad() As Integer
        Get
            Return _Mitad
        End Get
        Set(ByVal value As Integer)
            _Mitad = value
        End Set
    End Property
    Property Division() As Integer
        Get
            Return _Division
        End Get
        Set(ByVal value As Integer)
            _Division = value
        End Set
    End Property
    Property Personas() As Decimal
        Get
            Return _Personas
        End Get
        Set(ByVal value As Decimal)
            _Personas = value
        End Set
    End Property
    ''' <summary>
    ''' Inserts a new row through the entity from every field except _Id. _Id is not refreshed after
    ''' Save, so this object's Id keeps its earlier value.
    ''' </summary>
    Sub InsertarDetalle()
        Dim DetallesFactura As New TBLDETALLESFACTURASR
        With DetallesFactura
            ' AddNew creates the empty current row that the assignments below fill. Without it the
            ' entity has no new row to save.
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
            ' Save writes the pending new row. No transaction is opened here, so each call commits
            ' on its own.
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Inserts the same 22 values as InsertarDetalle, but into TBLDETALLESFACTURAS with a
    ''' hand-built parameterised INSERT instead of the entity.
    ''' </summary>
    Sub InsertarDetalleT()
        Dim CustomSqlCommand As New System.Data.SqlClient.SqlCommand
        Dim CustomSqlQuery As String

        Dim sb As New System.Text.StringBuilder
        ' The column list and the VALUES placeholder list must stay in the same order and have the
        ' same length. Adding a column means editing both lists and adding a matching parameter
        ' below.
        sb.Append("INSERT INTO TBLDETALLESFACTURAS ")
        sb.Append("( ")
        sb.Append("NUMERO,")
        sb.Append("REFERENCIA,")
        sb.Append("DESCRIPCION,")
        sb.Append("VALOR,")
        sb.Append("CANTIDAD,")
        sb.Append("DESCUENTO,")
        sb.Append("TARIFAIVA,")
        sb.Append("NUMEROREMISION,")
        sb.Append("ENSAMBLADO,")
        sb.Append("ANULADO,")
        sb.Append("NUMEROPEDIDO,")
        sb.Append("CCOSTOS,")
        sb.Append("UNIDADMEDIDA,")
        sb.Append("SERIE,")
        sb.Append("DOLARES,")
        sb.Append("CODIGOPROD,")
        sb.Append("PLANPROD,")
        sb.Append("DESCRIPCIONDOS,")
        sb.Append("BASE,")
        sb.Append("MITAD,")
        sb.Append("DIVISION,")
        sb.Append("PERSONAS")
        sb.Append(") ")


        sb.Append(" VALUES ")

        sb.Append("( ")
        sb.Append("@NUMERO,")
        sb.Append("@REFERENCIA,")
        sb.Append("@DESCRIPCION,")
        sb.Append("@VALOR,")
        sb.Append("@CANTIDAD,")
        sb.Append("@DESCUENTO,")
        sb.Append("@TARIFAIVA,")
        sb.Append("@NUMEROREMISION,")
        sb.Append("@ENSAMBLADO,")
        sb.Append("@ANULADO,")
        sb.Append("@NUMEROPEDIDO,")
        sb.Append("@CCOSTOS,")
        sb.Append("@UNIDADMEDIDA,")
        sb.Append("@SERIE,")
        sb.Append("@DOLARES,")
        sb.Append("@CODIGOPROD,")
        sb.Append("@PLANPROD,")
        sb.Append("@DESCRIPCIONDOS,")
        sb.Append("@BASE,")
        sb.Append("@MITAD,")
        sb.Append("@DIVISION,")
        sb.Append("@PERSONAS")
        sb.Append(") ")

        CustomSqlQuery = sb.ToString

        Dim cn As New System.Data.SqlClient.SqlConnection
        cn.ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()

        ' The connection is opened before the Using blocks, and the Using blocks then dispose the
        ' command and the connection when the insert ends, even if ExecuteNonQuery throws.
        cn.Open()

        Using cn
            Using CustomSqlCommand
                With CustomSqlCommand
                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = CustomSqlQuery
                    ' Each parameter name must match a placeholder in the query text. The
                    ' SqlDbType fixes how the value is sent: NUMERO goes as Char, the other text
                    ' fields as VarChar.
                    .Parameters.Add("@NUMERO", SqlDbType.Char).Value = _Numero
                    .Parameters.Add("@REFERENCIA", SqlDbType.VarChar).Value = _Referencia
                    .Parameters.Add("@DESCRIPCION", SqlDbType.VarChar).Value = _Descripcion
                    .Parameters.Add("@VALOR", SqlDbType.Decimal).Value = _Valor
                    .Parameters.Add("@CANTIDAD", SqlDbType.Decimal).Value = _Cantidad
                    .Parameters.Add("@DESCUENTO", SqlDbType.Decimal).Value = _Descuento
                    .Parameters.Add("@TARIFAIVA", SqlDbType.Decimal).Value = _TarifaIva
                    .Parameters.Add("@NUMEROREMISION", SqlDbType.VarChar).Value = _NumeroRemision
                    .Parameters.Add("@ENSAMBLADO", SqlDbType.Int).Value = _Ensamblado
                    .Parameters.Add("@ANULADO", SqlDbType.Int).Value = _Anulado
                    .Parameters.Add("@NUMEROPEDIDO", SqlDbType.VarChar).Value = _NumeroPedido
                    .Parameters.Add("@CCOSTOS", SqlDbType.VarChar).Value = _Ccostos
                    .Parameters.Add("@UNIDADMEDIDA", SqlDbType.VarChar).Value = _UnidadMedida
                    .Parameters.Add("@SERIE", SqlDbType.VarChar).Value = _Serie
                    .Parameters.Add("@DOLARES", SqlDbType.Decimal).Value = _Dolares
                    .Parameters.Add("@CODIGOPROD", SqlDbType.VarChar).Value = _CodigoProd
                    .Parameters.Add("@PLANPROD", SqlDbType.VarChar).Value = _PlanProd
                    .Parameters.Add("@DESCRIPCIONDOS", SqlDbType.VarChar).Value = _DescripcionDos
                    .Parameters.Add("@BASE", SqlDbType.Int).Value = _Base
                    .Parameters.Add("@MITAD", SqlDbType.Int).Value = _Mitad
                    .Parameters.Add("@DIVISION", SqlDbType.Int).Value = _Division
                    .Parameters.Add("@PERSONAS", SqlDbType.Decimal).Value = _Personas


                    ' ExecuteNonQuery returns the affected-row count, which is ignored here, and
                    ' _Id is not updated from the new row.
                    .ExecuteNonQuery()
                End With

            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Returns every detail row whose NUMERO equals the given number, in ascending ID order.
    ''' DefaultView.ToTable copies the rows into a new DataTable that is separate from the entity.
    ''' </summary>
    Function CargarDetalles(ByVal Numero As String) As DataTable
        Dim DetallesFacturas As New TBLDETALLESFACTURASR
        With DetallesFacturas
            ' The value and the Equal operator together make the WHERE clause NUMERO = value when
            ' Query.Load runs.
            .Where.NUMERO.Value = Numero
            .Where.NUMERO.Operator = WhereParameter.Operand.Equal
            ' Sorting by ID gives a stable line order. For example, rows with ids 12, 15 and 13
            ' come back as 12, 13, 15.
            .Query.AddOrderBy("ID", WhereParameter.Dir.ASC)
            .Query.Load()
            CargarDetalles = .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Reads detail rows for a number straight from TBLDETALLESFACTURAS with a DataAdapter. There
    ''' is no ORDER BY, so the server decides the row order, unlike CargarDetalles.
    ''' </summary>
    Function CargarDetallesT(ByVal Numero As String) As DataTable
        Dim strSql As String
        strSql = "SELECT * FROM  TBLDETALLESFACTURAS  WHERE NUMERO=@NUMERO"

        Dim _Conexion As System.Data.SqlClient.SqlConnection
        Dim _cadenaConexion As String = System.Configuration.ConfigurationManager.ConnectionStrings("MiConnectionString").ToString()

        _Conexion = New System.Data.SqlClient.SqlConnection
        _Conexion.ConnectionString = _cadenaConexion
        _Conexion.Open()
        Using _Conexion

        Dim sql As String = strSql
        Dim dataSet As New DataSet()
        Dim dataAdapter As New SqlClient.SqlDataAdapter()
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.Connection = _Conexion
        sqlCommand.CommandText = sql
        ' A Nothing number becomes an empty string, so the command still has a value for @NUMERO
        ' and matches rows whose NUMERO is empty. AddWithValue infers the SQL type from the .NET
        ' string.
        sqlCommand.Parameters.AddWithValue("@NUMERO", If(Numero, String.Empty))
        ' Gives the query up to 120 seconds before the command times out, instead of the ADO.NET
        ' default.
        sqlCommand.CommandTimeout = 120
        dataAdapter.SelectCommand = sqlCommand
        ' Fill works on the already open connection and puts the rows into a table named
        ' TBLDETALLESFACTURAS, which the next line looks up by that name.
        dataAdapter.Fill(dataSet, "TBLDETALLESFACTURAS")

        ' Returning inside Using disposes the connection after the table is filled. The DataTable
        ' holds its rows in memory, so it stays usable after that.
        Return dataSet.Tables("TBLDETALLESFACTURAS")
        End Using
    End Function

    ''' <summary>
    ''' Loads the row with the given primary key and copies every column, including ID, into the
    ''' fields, overwriting whatever the properties held. It does not touch the pending-deletion
    ''' queue.
    ''' </summary>
    Sub CargarDetalle(ByVal Id As Integer)
        Dim DetallesFactura As New TBLDETALLESFACTURASR
        With DetallesFactura
            .LoadByPrimaryKey(Id)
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
        End With
    End Sub
    ''' <summary>
    ''' Updates the row whose key is the Id argument, not _Id, by writing all current fields except
    ''' ID over it. The usual sequence is CargarDetalle(id), change properties, then Modificar(id).
    ''' </summary>
    Sub Modificar(ByVal Id As Integer)
        Dim DetallesFacturas As New TBLDETALLESFACTURASR
        With DetallesFacturas
            ' The row must be loaded first so that Save issues an UPDATE of that existing row
            ' instead of an insert.
            .LoadByPrimaryKey(Id)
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
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Deletes every queued id, one entity and one Save per id, so each deletion commits on its
    ''' own. If one of them throws, the ids already processed stay deleted and the queue is not
    ''' cleared.
    ''' </summary>
    Sub Eliminar()
        Dim Id As String
        ' The loop variable is a String, so each queued Integer is converted to text here and back
        ' with CInt below. For example, 42 becomes "42" and then 42 again.
        For Each Id In _DetallesEliminados
            Dim BorrarDetalle As New TBLDETALLESFACTURASR
            With BorrarDetalle
                .LoadByPrimaryKey(CInt(Id))
                ' MarkAsDeleted only flags the loaded row. The DELETE is sent by the Save that
                ' follows.
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' Emptying the queue after every id is processed keeps a later call from deleting the same
        ' ids again.
        _DetallesEliminados.Clear()
    End Sub
End Class
