' Keeps one ICA rate record (code, name and decimal percentage) in private fields and moves it to
' and from the TBLRETENCIONICA table. The steps match the other record classes: callers set the
' properties and then call Insertar or Modificar, or call CargarTarifaIca and then read the
' properties. Each method creates its own TBLRETENCIONICA object, so only the three fields carry
' state between calls. The list methods return rows ordered by CODIGO or NOMBRE and filter with
' LIKE patterns.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class TarifasIca

#Region "Atributos"

    Private _Codigo As String
    Private _Nombre As String
    ''' <summary>
    ''' A Decimal starts at 0, so Insertar stores 0 when Porcentaje was never set.
    ''' </summary>
    Private _Porcentaje As Decimal

#End Region

#Region "Propiedades"

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Valor As String)
            _Codigo = Valor
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Valor As String)
            _Nombre = Valor
        End Set
    End Property

    Public Property Porcentaje() As Decimal
        Get
            Return _Porcentaje
        End Get
        Set(ByVal Valor As Decimal)
            _Porcentaje = Valor
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Adds a single new row from the three fields, with _Codigo as its key, and saves it at once.
    ''' </summary>
    Public Sub Insertar()
        Dim obj As New TBLRETENCIONICA
        With obj
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .PORCENTAJE = _Porcentaje
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The key comes from the argument, and only NOMBRE and PORCENTAJE are overwritten, so the
    ''' stored code never changes.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim obj As New TBLRETENCIONICA
        With obj
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .PORCENTAJE = _Porcentaje
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Loads by key, marks the row deleted, and Save sends the delete.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim obj As New TBLRETENCIONICA
        With obj
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when at least one row came back for the code.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim obj As New TBLRETENCIONICA
        obj.LoadByPrimaryKey(Codigo)
        If obj.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim obj As New TBLRETENCIONICA
        With obj
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim obj As New TBLRETENCIONICA
        With obj
            ' "5" becomes "%5%" and matches any code that contains 5. The characters % and _
            ' inside the argument also act as wildcards.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim obj As New TBLRETENCIONICA
        With obj
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim obj As New TBLRETENCIONICA
        With obj
            ' A prefix match: "Co" becomes "Co%" and matches only names that begin with Co.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            ' Returns the underlying table rather than a copy made with ToTable; the order comes
            ' from the query's NOMBRE sort.
            Return .DefaultView.Table
        End With
    End Function

    Public Sub CargarTarifaIca(ByVal Codigo As String)
        Dim obj As New TBLRETENCIONICA
        With obj
            ' An equality filter on CODIGO; the loaded row's three columns then replace the
            ' private fields.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load("AND")
            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _Porcentaje = .PORCENTAJE
        End With
    End Sub

#End Region

End Class
