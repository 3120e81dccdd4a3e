''' <summary>
''' Holds one assembly production-order record of 24 fields and copies it to and from
''' CapaDatos.OrdenProduccionEnsambleDAL, keyed by Consecutivo. Each method builds a fresh DAL
''' object, so the only state shared across calls is this object's own fields. Insertar writes every
''' field into a new row and returns the stored Consecutivo. Modificar loads a row by key and
''' overwrites every field except the key, while Cargar does the reverse and fills every field from
''' a row. Eliminar, ValidarExistencia and the two list methods work on the table directly without
''' touching the fields.
''' </summary>
Public Class OrdenProduccionEnsambleBO

#Region " Atributos "
    Private _Consecutivo As Integer
    Private _Cliente As String
    Private _Fecha As Date
    ''' <summary>
    ''' Unidades, UnidadesDespachadas and UnidadesFaltantes are separate stored values. Nothing here
    ''' derives one from the others or checks that they add up; for example, 100 units with 30
    ''' dispatched does not set the missing units to 70.
    ''' </summary>
    Private _Unidades As Decimal
    Private _NumeroOrden As String
    Private _Referencia As String
    Private _Mrp As String
    Private _UnidadesDespachadas As Decimal
    Private _UnidadesFaltantes As Decimal
    ''' <summary>
    ''' The three lot fields are Date values and are copied unchanged in every direction.
    ''' </summary>
    Private _LoteCable As Date
    Private _LotePolicarbonato As Date
    Private _LoteLaton As Date
    Private _Descripcion As String
    Private _Elemento As String
    Private _Caracteristica As String
    ''' <summary>
    ''' The Verificar fields, Reviso, Aprobo and Despachado are free strings; this class sets no
    ''' allowed values for them.
    ''' </summary>
    Private _VerificarEncaje As String
    Private _VerificarLargo As String
    Private _VerificarColor As String
    Private _VerificarFijacion As String
    Private _Observaciones As String
    ''' <summary>
    ''' FechaEntrega is kept as text, unlike Fecha and the lot fields, so this class makes no date
    ''' check or conversion on it.
    ''' </summary>
    Private _FechaEntrega As String
    Private _Reviso As String
    Private _Aprobo As String
    Private _Despachado As String
#End Region

#Region " Propiedades "
    ''' <summary>
    ''' Setting this affects only Insertar; Modificar, Eliminar, ValidarExistencia, ListarPorCodigo
    ''' and Cargar take the key as an argument instead.
    ''' </summary>
    Public Property Consecutivo() As Integer
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property

    Public Property Cliente() As String
        Get
            Return _Cliente
        End Get
        Set(ByVal value As String)
            _Cliente = value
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

    Public Property Unidades() As Decimal
        Get
            Return _Unidades
        End Get
        Set(ByVal value As Decimal)
            _Unidades = value
        End Set
    End Property

    Public Property NumeroOrden() As String
        Get
            Return _NumeroOrden
        End Get
        Set(ByVal value As String)
            _NumeroOrden = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Public Property Mrp() As String
        Get
            Return _Mrp
        End Get
        Set(ByVal value As String)
            _Mrp = value
        End Set
    End Property

    Public Property UnidadesDespachadas() As Decimal
        Get
            Return _UnidadesDespachadas
        End Get
        Set(ByVal value As Decimal)
            _UnidadesDespachadas = value
        End Set
    End Property

    Public Property UnidadesFaltantes() As Decimal
        Get
            Return _UnidadesFaltantes
        End Get
        Set(ByVal value As Decimal)
            _UnidadesFaltantes = value
        End Set
    End Property

    Public Property LoteCable() As Date
        Get
            Return _LoteCable
        End Get
        Set(ByVal value As Date)
            _LoteCable = value
        End Set
    End Property

    Public Property LotePolicarbonato() As Date
        Get
            Return _LotePolicarbonato
        End Get
        Set(ByVal value As Date)
            _LotePolicarbonato = value
        End Set
    End Property

    Public Property LoteLaton() As Date
        Get
            Return _LoteLaton
        End Get
        Set(ByVal value As Date)
            _LoteLaton = value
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

    Public Property Elemento() As String
        Get
            Return _Elemento
        End Get
        Set(ByVal value As String)
            _Elemento = value
        End Set
    End Property

    Public Property Caracteristica() As String
        Get
            Return _Caracteristica
        End Get
        Set(ByVal value As String)
            _Caracteristica = value
        End Set
    End Property

    Public Property VerificarEncaje() As String
        Get
            Return _VerificarEncaje
        End Get
        Set(ByVal value As String)
            _VerificarEncaje = value
        End Set
    End Property

    Public Property VerificarLargo() As String
        Get
            Return _VerificarLargo
        End Get
        Set(ByVal value As String)
            _VerificarLargo = value
        End Set
    End Property

    Public Property VerificarColor() As String
        Get
            Return _VerificarColor
        End Get
        Set(ByVal value As String)
            _VerificarColor = value
        End Set
    End Property

    Public Property VerificarFijacion() As String
        Get
            Return _VerificarFijacion
        End Get
        Set(ByVal value As String)
            _VerificarFijacion = value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(ByVal value As String)
            _Observaciones = value
        End Set
    End Property

    Public Property FechaEntrega() As String
        Get
            Return _FechaEntrega
        End Get
        Set(ByVal value As String)
            _FechaEntrega = value
        End Set
    End Property

    Public Property Reviso() As String
        Get
            Return _Reviso
        End Get
        Set(ByVal value As String)
            _Reviso = value
        End Set
    End Property

    Public Property Aprobo() As String
        Get
            Return _Aprobo
        End Get
        Set(ByVal value As String)
            _Aprobo = value
        End Set
    End Property

    Public Property Despachado() As String
        Get
            Return _Despachado
        End Get
        Set(ByVal value As String)
            _Despachado = value
        End Set
    End Property
#End Region

#Region " Metodos "
    ''' <summary>
    ''' Copies all 24 fields into a fresh row through AddNew, with no validation before Save. Any
    ''' field left unset goes in with its language default: Nothing for strings, zero for decimals
    ''' and the minimum Date value for dates.
    ''' </summary>
    Public Function Insertar() As Integer
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .AddNew()
            .Consecutivo = _Consecutivo
            .Cliente = _Cliente
            .Fecha = _Fecha
            .Unidades = _Unidades
            .NumeroOrden = _NumeroOrden
            .Referencia = _Referencia
            .Mrp = _Mrp
            .UnidadesDespachadas = _UnidadesDespachadas
            .UnidadesFaltantes = _UnidadesFaltantes
            .LoteCable = _LoteCable
            .LotePolicarbonato = _LotePolicarbonato
            .LoteLaton = _LoteLaton
            .Descripcion = _Descripcion
            .Elemento = _Elemento
            .Caracteristica = _Caracteristica
            .VerificarEncaje = _VerificarEncaje
            .VerificarLargo = _VerificarLargo
            .VerificarColor = _VerificarColor
            .VerificarFijacion = _VerificarFijacion
            .Observaciones = _Observaciones
            .FechaEntrega = _FechaEntrega
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Despachado = _Despachado
            .Save()
            ' Read after Save, so the caller gets the key as the DAL holds it once the row is
            ' stored, not the field as set.
            Return .Consecutivo
        End With
    End Function

    ''' <summary>
    ''' The argument picks the row, and _Consecutivo is never written, so Modificar cannot change a
    ''' record's key. The other 23 fields replace the stored values, including any left at their
    ''' defaults on this object.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            .Cliente = _Cliente
            .Fecha = _Fecha
            .Unidades = _Unidades
            .NumeroOrden = _NumeroOrden
            .Referencia = _Referencia
            .Mrp = _Mrp
            .UnidadesDespachadas = _UnidadesDespachadas
            .UnidadesFaltantes = _UnidadesFaltantes
            .LoteCable = _LoteCable
            .LotePolicarbonato = _LotePolicarbonato
            .LoteLaton = _LoteLaton
            .Descripcion = _Descripcion
            .Elemento = _Elemento
            .Caracteristica = _Caracteristica
            .VerificarEncaje = _VerificarEncaje
            .VerificarLargo = _VerificarLargo
            .VerificarColor = _VerificarColor
            .VerificarFijacion = _VerificarFijacion
            .Observaciones = _Observaciones
            .FechaEntrega = _FechaEntrega
            .Reviso = _Reviso
            .Aprobo = _Aprobo
            .Despachado = _Despachado
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads by key, marks the row deleted and saves in one step; this object's fields keep their
    ''' values afterwards.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when LoadByPrimaryKey finds a row for the key, False otherwise; the row is not copied
    ''' into the fields.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            If Dao.RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns every row ordered by Consecutivo ascending, as a DataTable copy detached from the
    ''' DAL.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .Query.AddOrderBy(Dao.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Uses the LIKE operator, but the integer carries no % wildcards, unlike
    ''' OrdenesComprasBO.ListarPorCodigo. With 12, the filter therefore targets key 12 rather than
    ''' every key containing 12.
    ''' </summary>
    Public Function ListarPorCodigo(ByVal Consecutivo As Integer) As DataTable
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .Where.Consecutivo.Value = Consecutivo
            .Where.Consecutivo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(Dao.ColumnNames.Consecutivo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Fills all 24 fields from the row with the given key. Existence is not checked here;
    ''' ValidarExistencia is the call that tells whether the key is present.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim Dao As New CapaDatos.OrdenProduccionEnsambleDAL
        With Dao
            .LoadByPrimaryKey(Consecutivo)
            ' Taken from the row, so after Cargar the object holds the stored key along with the
            ' other fields.
            _Consecutivo = .Consecutivo
            _Cliente = .Cliente
            _Fecha = .Fecha
            _Unidades = .Unidades
            _NumeroOrden = .NumeroOrden
            _Referencia = .Referencia
            _Mrp = .Mrp
            _UnidadesDespachadas = .UnidadesDespachadas
            _UnidadesFaltantes = .UnidadesFaltantes
            _LoteCable = .LoteCable
            _LotePolicarbonato = .LotePolicarbonato
            _LoteLaton = .LoteLaton
            _Descripcion = .Descripcion
            _Elemento = .Elemento
            _Caracteristica = .Caracteristica
            _VerificarEncaje = .VerificarEncaje
            _VerificarLargo = .VerificarLargo
            _VerificarColor = .VerificarColor
            _VerificarFijacion = .VerificarFijacion
            _Observaciones = .Observaciones
            _FechaEntrega = .FechaEntrega
            _Reviso = .Reviso
            _Aprobo = .Aprobo
            _Despachado = .Despachado
        End With
    End Sub
#End Region

End Class
