''' <summary>
''' Clase Costos
''' </summary>
Public Class Costos
#Region "Atributos"
    Private _Id As Int32
    Private _Bodega As String
    Private _Referencia As String
    Private _Cantidad As Decimal
    Private _Costo As Decimal
    Private _CostoPonderado As Decimal
    Private _Fecha As DateTime
    Private _Documento As String
#End Region

#Region "Propiedades"
    Public Property Id() As Int32
        Get
            Return _Id
        End Get

        Set(ByVal Value As Int32)
            _Id = Value
        End Set
    End Property

    Public Property Bodega() As String
        Get
            Return _Bodega
        End Get

        Set(ByVal Value As String)
            _Bodega = Value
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

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get

        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

    Public Property Costo() As Decimal
        Get
            Return _Costo
        End Get

        Set(ByVal Value As Decimal)
            _Costo = Value
        End Set
    End Property

    Public Property CostoPonderado() As Decimal
        Get
            Return _CostoPonderado
        End Get

        Set(ByVal Value As Decimal)
            _CostoPonderado = Value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get

        Set(ByVal Value As DateTime)
            _Fecha = Value
        End Set
    End Property

    Public Property Documento() As String
        Get
            Return _Documento
        End Get

        Set(ByVal Value As String)
            _Documento = Value
        End Set
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Insertar
    ''' Inserta los datos de la clase Costos en la base de datos.
    ''' </summary>
    Public Sub Insertar()
        Dim Costos As New CapaDatos.TBLCOSTOS

        With Costos
            ' AddNew must come before the assignments so the values go into a new row rather than
            ' a loaded one.
            .AddNew()
            .BODEGA = _Bodega
            .REFERENCIA = _Referencia
            .CANTIDAD = _Cantidad
            .COSTO = _Costo
            .COSTOPONDERADO = _CostoPonderado
            .FECHA = _Fecha

            ' Id is never set here, so _Id keeps its prior value after Save.
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Modificar
    ''' Guarda los cambos de un objeto Costos en la base de datos.
    ''' </summary>
    ''' <param name="Codigo">Cadena que representa la llave primaria</param>
    Public Sub Modificar(ByVal Codigo As String)
        Dim Costos As New CapaDatos.TBLCOSTOS
        With Costos

            ' Codigo must be numeric text: CInt throws on other input and rounds decimals to the
            ' nearest even integer, so "12.5" loads row 12. Modificar and Eliminar use the same
            ' conversion.
            .LoadByPrimaryKey(CInt(Codigo))
            .BODEGA = _Bodega
            .REFERENCIA = _Referencia
            .CANTIDAD = _Cantidad
            .COSTO = _Costo
            .COSTOPONDERADO = _CostoPonderado
            .FECHA = _Fecha

            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Eliminar
    ''' Elimnina un objeto Costos de la base de datos.
    ''' </summary>
    ''' <param name="Codigo">Cadena que representa la llave primaria</param>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim Costos As New CapaDatos.TBLCOSTOS
        With Costos
            .LoadByPrimaryKey(CInt(Codigo))
            ' MarkAsDeleted only flags the loaded row; nothing is removed from the database until
            ' Save runs.
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' ValidarExistencia
    ''' Realiza la consulta para verificar si existe un costo en la base de datos 
    ''' </summary>
    ''' <param name="Codigo">Cadena que representa la llave primaria</param>
    ''' <returns>Retorna True si existe un costo con dicho codigo o False si no existe </returns>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim Costos As New CapaDatos.TBLCOSTOS
        Costos.LoadByPrimaryKey(CInt(Codigo))
        ' The key exists only if the primary-key load returned at least one row.
        If Costos.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ListarTodos
    ''' Obtiene todos los objetos de la clase Costos de la base de datos
    ''' </summary>
    ''' <returns>Retorna un DataTable que representa la coleccion de objetos solicitados</returns>
    Public Function ListarTodos() As DataTable
        Dim Costos As New CapaDatos.TBLCOSTOS
        With Costos
            ' Rows come back in ascending ID order.
            .Query.AddOrderBy("ID", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' ToTable returns a new DataTable, so edits to the result do not touch the loaded
            ' rows.
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Loads the record with the given Id into this object's fields, replacing their current
    ''' values.
    ''' </summary>
    Public Sub CargarCosto(ByVal Id As Int32)
        Dim Costos As New CapaDatos.TBLCOSTOS
        With Costos
            .Where.ID.Value = Id
            .Where.ID.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            ' The filter is ID equal to Id, so at most the matching row is read into the fields
            ' below.
            .Query.Load()

            _Id = .ID
            _Bodega = .BODEGA
            _Referencia = .REFERENCIA
            _Cantidad = .CANTIDAD
            _Costo = .COSTO
            _CostoPonderado = .COSTOPONDERADO
            _Fecha = .FECHA

        End With
    End Sub

#End Region
End Class
