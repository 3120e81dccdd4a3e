''' <summary>
''' Holds one record made of a Codigo key and a Nombre, and moves it to and from storage through
''' CapaDatos.CodigosOperacionesDAL. Every method builds its own new DAL object, so the two fields
''' are the only state kept between calls. Cargar fills the fields from a stored row, and Insertar
''' and Modificar write them back. The list methods return new DataTables sorted ascending, and the
''' searches wrap the text in % on both sides for a LIKE match.
''' </summary>
Public Class CodigosOperacionesBO

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    ''' <summary>
    ''' Codigo and Nombre must both be set before this call, because they are copied as they stand
    ''' into a new row, which Save then stores.
    ''' </summary>
    Public Sub Insertar()
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL
        With Codigos
            .AddNew()
            .Codigo = _Codigo
            .Nombre = _Nombre
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The argument, not the Codigo field, selects the row. Only Nombre is written, so a stored
    ''' code is never changed here.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL

        With Codigos
            .LoadByPrimaryKey(Codigo)
            .Nombre = _Nombre
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Codigo As String)
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL
        With Codigos
            ' The row is loaded by key and flagged for deletion. Nothing is removed until Save
            ' runs.
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL
        With Codigos
            .LoadByPrimaryKey(Codigo)
        End With
        ' Returns True when loading by key brought back at least one row, and False otherwise.
        If Codigos.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL
        With Codigos
            .Query.AddOrderBy(Codigos.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' DefaultView.ToTable builds a new DataTable, so callers can keep the result without
            ' holding the DAL object.
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorCodigo() As DataTable
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL
        With Codigos
            ' Reads the Codigo property rather than an argument, so Codigo must be set first. For
            ' example, "OP" becomes "%OP%" and matches every code that contains OP.
            .Where.Codigo.Value = String.Format("%{0}%", Codigo)
            .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy(Codigos.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim TA As New CapaDatos.CodigosOperacionesDAL

        With TA
            .Where.Codigo.Value = String.Format("%{0}%", Codigo)
            .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            .Query.AddOrderBy(TA.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        Dim TA As New CapaDatos.CodigosOperacionesDAL

        With TA
            .Where.Nombre.Value = String.Format("%{0}%", Nombre)
            .Where.Nombre.Operator = MyGeneration.dOOdads.WhereParameter.Operand.[Like]
            ' Caps the result at 1000 rows. For example, "cor" becomes "%cor%" and matches any
            ' Nombre containing cor, sorted by Nombre.
            .Query.Top = 1000
            .Query.AddOrderBy(TA.ColumnNames.Nombre, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Sub Cargar(ByVal Codigo As String)
        Dim Codigos As New CapaDatos.CodigosOperacionesDAL
        With Codigos
            ' After this load, both fields take the stored values, so the properties show what is
            ' saved under that key.
            .LoadByPrimaryKey(Codigo)
            _Codigo = .Codigo
            _Nombre = .Nombre
        End With
    End Sub

End Class
