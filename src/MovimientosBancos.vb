' Reads and writes rows of TBLMOVIMIENTOSBANCOS. Eight private fields mirror one row: they are set
' through the properties before Insertar or Modificar, or filled from the database by CargarBanco.
' Each method creates its own data-class instance, so only these fields carry state between calls.
' Rows are keyed by an integer Id, which Insertar never assigns. ListarTodos returns the rows
' sorted by that Id.
Imports CapaDatos


Public Class MovimientosBancos

    ''' <summary>
    ''' Row key. CargarBanco fills it, but neither Insertar nor Modificar writes it back.
    ''' </summary>
    Private _Id As Integer
    Private _Fecha As Date
    ''' <summary>
    ''' Kept as given. Nothing here derives it from _Fecha, so callers must keep the month and the
    ''' date consistent.
    ''' </summary>
    Private _Mes As String
    Private _Banco As String
    ''' <summary>
    ''' Incoming and outgoing amounts are held as two separate Decimal values rather than one signed
    ''' amount. Each stays 0 until it is set.
    ''' </summary>
    Private _Entrada As Decimal
    Private _Salida As Decimal
    Private _Descripcion As String
    Private _Documento As String

    Sub New()
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal value As String)
            _Mes = value
        End Set
    End Property
    Public Property Banco() As String
        Get
            Return _Banco
        End Get
        Set(ByVal value As String)
            _Banco = value
        End Set
    End Property
    Public Property Entrada() As Decimal
        Get
            Return _Entrada
        End Get
        Set(ByVal value As Decimal)
            _Entrada = value
        End Set
    End Property
    Public Property Salida() As Decimal
        Get
            Return _Salida
        End Get
        Set(ByVal value As Decimal)
            _Salida = value
        End Set
    End Property
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(ByVal value As String)
            _Documento = value
        End Set
    End Property
    ''' <summary>
    ''' Adds a row from every field except _Id. AddNew must come before the assignments, and Save
    ''' commits them.
    ''' </summary>
    Public Sub Insertar()

        Dim Insertar As New TBLMOVIMIENTOSBANCOS

        With Insertar
            .AddNew()
            .Fecha = _Fecha
            .Mes = _Mes
            .Banco = _Banco
            .Entrada = _Entrada
            .Salida = _Salida
            .Descripcion = _Descripcion
            .Documento = _Documento
            .Save()
        End With


    End Sub
    ''' <summary>
    ''' Overwrites all seven non-key columns of the row loaded by Codigo with the current fields.
    ''' Every field must therefore hold its intended value, for example by calling CargarBanco first
    ''' and then changing only what should differ; otherwise unset fields replace the stored data.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)

        Dim Modificar As New TBLMOVIMIENTOSBANCOS

        With Modificar
            .LoadByPrimaryKey(Codigo)
            .Fecha = _Fecha
            .Mes = _Mes
            .Banco = _Banco
            .Entrada = _Entrada
            .Salida = _Salida
            .Descripcion = _Descripcion
            .Documento = _Documento
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' Looks up the row by its integer Id and flags it as deleted; the delete only happens on Save.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As Integer)

        Dim Eliminar As New TBLMOVIMIENTOSBANCOS

        With Eliminar
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With

    End Sub
    ''' <summary>
    ''' A lookup by key yields at most one row, so RowCount above 0 means a movement with this Id
    ''' exists.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As Integer) As Boolean

        Dim Bancos As New TBLMOVIMIENTOSBANCOS
        Bancos.LoadByPrimaryKey(Codigo)


        If Bancos.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function ListarTodos() As DataTable

        Dim Tabla As New TBLMOVIMIENTOSBANCOS

        With Tabla
            .Query.AddOrderBy(TBLMOVIMIENTOSBANCOS.ColumnNames.Id, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With


    End Function
    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable

        Dim Tabla As New TBLBANCOS

        With Tabla
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim Tabla As New TBLBANCOS

        With Tabla
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable

        End With

    End Function
    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable

        Dim Tabla As New TBLBANCOS

        With Tabla
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.LIKE
            .Query.AddOrderBy(TBLBANCOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.Table

        End With

    End Function
    ''' <summary>
    ''' Filters on exact Id equality and copies all eight columns, Id included, into the fields.
    ''' This loads a movement so it can be edited and passed back to Modificar.
    ''' </summary>
    Public Sub CargarBanco(ByVal Codigo As Integer)

        Dim Tabla As New TBLMOVIMIENTOSBANCOS

        With Tabla
            .Where.Id.Value = Codigo
            .Where.Id.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Id = Tabla.Id
            _Fecha = Tabla.Fecha
            _Mes = Tabla.Mes
            _Banco = Tabla.Banco
            _Entrada = Tabla.Entrada
            _Salida = Tabla.Salida
            _Descripcion = Tabla.Descripcion
            _Documento = Tabla.Documento

        End With

    End Sub

End Class
