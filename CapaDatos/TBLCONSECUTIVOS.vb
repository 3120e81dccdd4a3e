''' <summary>
''' The TBLCONSECUTIVOS table.
''' </summary>
Public Class TBLCONSECUTIVOS
    Inherits SqlClientEntity

    Public Sub New()
        ' Keyed by the text column Codigo, even though BloquearDocumento selects rows by the
        ' Integer column Documento.
        MyBase.New("TBLCONSECUTIVOS", Nothing, New String() {"Codigo"})
        ConnectionString = Conectar.Conexion
    End Sub

    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Filters exist for Codigo, Descripcion and Documento. ColumnNames below has constants for
    ''' only the first two.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Codigo As WhereParameter = Add("Codigo")
        Public ReadOnly Property Descripcion As WhereParameter = Add("Descripcion")
        Public ReadOnly Property Documento As WhereParameter = Add("Documento")
    End Class

    Public Class ColumnNames
        Public Const Codigo As String = "Codigo"
        Public Const Descripcion As String = "Descripcion"
    End Class

    Public Function LoadByPrimaryKey(ByVal Codigo As String) As Boolean
        Return LoadByKeys(Codigo)
    End Function

    Public Property Bandera() As String
        Get
            Return GetColumn("Bandera")
        End Get
        Set(ByVal Value As String)
            SetColumn("Bandera", Value)
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return GetColumn("Codigo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Codigo", Value)
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return GetColumn("Descripcion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Descripcion", Value)
        End Set
    End Property

    Public Property Desde() As String
        Get
            Return GetColumn("Desde")
        End Get
        Set(ByVal Value As String)
            SetColumn("Desde", Value)
        End Set
    End Property

    ''' <summary>
    ''' BloquearDocumento selects rows by this Integer column, not by the key Codigo, so every row
    ''' that shares a Documento value is locked together.
    ''' </summary>
    Public Property Documento() As Integer
        Get
            Return GetColumn("Documento")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Documento", Value)
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return GetColumn("Fecha")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha", Value)
        End Set
    End Property

    Public Property Formatoimpresion() As String
        Get
            Return GetColumn("Formatoimpresion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Formatoimpresion", Value)
        End Set
    End Property

    Public Property Hasta() As String
        Get
            Return GetColumn("Hasta")
        End Get
        Set(ByVal Value As String)
            SetColumn("Hasta", Value)
        End Set
    End Property

    ''' <summary>
    ''' BloquearDocumento assigns this column to itself, so that call never changes its value.
    ''' </summary>
    Public Property Inicial() As String
        Get
            Return GetColumn("Inicial")
        End Get
        Set(ByVal Value As String)
            SetColumn("Inicial", Value)
        End Set
    End Property

    Public Property Post() As String
        Get
            Return GetColumn("Post")
        End Get
        Set(ByVal Value As String)
            SetColumn("Post", Value)
        End Set
    End Property

    Public Property Prefijo() As String
        Get
            Return GetColumn("Prefijo")
        End Get
        Set(ByVal Value As String)
            SetColumn("Prefijo", Value)
        End Set
    End Property

    Public Property Resolucion() As String
        Get
            Return GetColumn("Resolucion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Resolucion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Locks the document's sequence rows until this thread's transaction ends: a second caller
    ''' waits here, then reads the number the first one stored.
    ''' </summary>
    Public Sub BloquearDocumento(ByVal Documento As Integer)
        ' Setting Inicial to its own value changes no data, but the database takes update locks on
        ' each row with that Documento. Inside an open transaction those locks last until commit
        ' or rollback. With no transaction open, the statement commits by itself and the locks end
        ' with it. If no row matches, nothing is locked. The lock must be taken before the
        ' sequence values are read, so that the read happens under it.
        LoadFromRawSql("UPDATE [TBLCONSECUTIVOS] SET [Inicial] = [Inicial] WHERE [Documento] = {0}", Documento)
    End Sub

End Class
