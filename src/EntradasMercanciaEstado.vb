' Handles the header record of a goods entry through CapaDatos.TblEntradasMercancia, carrying
' status, observation and user along with _Numero and _Fecha. Cargar copies a stored row into the
' fields, and Modificar and Insertar write the fields back. Anular changes only the stored ESTADO
' column. The query functions return DataTables for lookups by number, and ValidarPedido counts
' matching rows in TblPedidos.
Partial Public Class EntradasMercancia
    Private _Observacion As String
    Private _Estado As Integer
    Private _Usuario As String

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property
    Public Property Estado() As Integer
        Get
            Return _Estado
        End Get
        Set(ByVal value As Integer)
            _Estado = value
        End Set
    End Property
    Public Property Usuario() As String
        Get
            Return _Usuario
        End Get
        Set(ByVal value As String)
            _Usuario = value
        End Set
    End Property

    ''' <summary>
    ''' Numero and Fecha must be set before calling, since both are written into the new row along
    ''' with the fields declared here.
    ''' </summary>
    Public Sub Insertar()
        Dim Entrada As New CapaDatos.TblEntradasMercancia
        With Entrada
            .AddNew()
            .Numero = _Numero
            .Fecha = _Fecha
            .Observacion = _Observacion
            .ESTADO = _Estado
            .Usuario = _Usuario
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Uses the LIKE operator with the argument passed unchanged. The caller adds wildcards such as
    ''' % for partial matches, and without them it matches exactly. Results are sorted by numero.
    ''' </summary>
    Public Function CargarEntradas(ByVal Numero As String) As DataTable
        Dim Entrada As New CapaDatos.TblEntradasMercancia
        With Entrada
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function
    Public Sub Cargar(ByVal Numero As String)
        Dim Entrada As New CapaDatos.TblEntradasMercancia
        With Entrada
            .LoadByPrimaryKey(Numero)
            _Numero = .Numero
            _Fecha = .Fecha
            _Observacion = .Observacion
            _Estado = .ESTADO
            _Usuario = .Usuario
        End With
    End Sub
    ''' <summary>
    ''' The key finds the row and Numero itself is never rewritten. Fecha, Observacion, ESTADO and
    ''' Usuario are all overwritten from the fields.
    ''' </summary>
    Public Sub Modificar(ByVal Numero As String)
        Dim Entrada As New CapaDatos.TblEntradasMercancia
        With Entrada
            .LoadByPrimaryKey(Numero)
            .Fecha = _Fecha
            .Observacion = _Observacion
            .ESTADO = _Estado
            .Usuario = _Usuario
            .Save()

        End With
    End Sub
    ''' <summary>
    ''' Sets the stored ESTADO to 0 and saves, leaving the other columns alone. The in-memory
    ''' _Estado is not updated, so call Cargar again to see the new value.
    ''' </summary>
    Public Sub Anular(ByVal Numero As String)
        Dim Entrada As New CapaDatos.TblEntradasMercancia
        With Entrada
            .LoadByPrimaryKey(Numero)
            .ESTADO = 0
            .Save()

        End With
    End Sub
    ''' <summary>
    ''' Returns the number of TblPedidos rows loaded for this Numero. A result of 0 means no
    ''' matching order was found.
    ''' </summary>
    Public Function ValidarPedido(ByVal Numero As String) As Integer
        Dim Pedido As New CapaDatos.TblPedidos
        With Pedido
            .Where.Numero.Value = Numero
            .Query.Load()
            Return .RowCount
        End With
    End Function
    ''' <summary>
    ''' Runs the same LIKE query as CargarEntradas, with the same ordering and wildcard rules.
    ''' </summary>
    Public Function CargarEntradasPorCodigo(ByVal Numero As String) As DataTable
        Dim Entrada As New CapaDatos.TblEntradasMercancia
        With Entrada
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

End Class
