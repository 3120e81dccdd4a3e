''' <summary>
''' The TBLDETALLESNOTASCREDITOCXC table.
''' </summary>
Public Class TBLDETALLESNOTASCREDITOCXC
    Inherits SqlClientEntity

    Public Sub New()
        ' Passes the table name, then "Id", then a key array holding only "Id". Because the array
        ' has one entry, LoadByKeys is given exactly one value by LoadByPrimaryKey below.
        MyBase.New("TBLDETALLESNOTASCREDITOCXC", "Id", New String() {"Id"})
        ' Conectar.Conexion is read once here. VB has already run the Where initializer by this
        ' point, so Track is called before the connection string is assigned.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Each entity builds its own filter object once, in the property initializer. It goes through
    ''' Track before being stored, and the read-only property keeps it from being replaced later.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Numero is the only column this filter class exposes. The string given to Add must match
        ''' the name that the Numero property reads and writes.
        ''' </summary>
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' For example, LoadByPrimaryKey(15) forwards 15 as the single value for the Id key column. The
    ''' Boolean returned is whatever LoadByKeys reports.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    Public Property Anulado() As Integer
        Get
            Return GetColumn("Anulado")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Anulado", Value)
        End Set
    End Property

    Public Property CCOSTOS() As String
        Get
            Return GetColumn("CCOSTOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CCOSTOS", Value)
        End Set
    End Property

    Public Property Cuentacontable() As String
        Get
            Return GetColumn("Cuentacontable")
        End Get
        Set(ByVal Value As String)
            SetColumn("Cuentacontable", Value)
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

    Public Property Factura() As String
        Get
            Return GetColumn("Factura")
        End Get
        Set(ByVal Value As String)
            SetColumn("Factura", Value)
        End Set
    End Property

    ''' <summary>
    ''' Id is the column named as the key in the constructor, so it is the value LoadByPrimaryKey
    ''' looks up.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
        End Set
    End Property

    Public Property Naturaleza() As Integer
        Get
            Return GetColumn("Naturaleza")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Naturaleza", Value)
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return GetColumn("Numero")
        End Get
        Set(ByVal Value As String)
            SetColumn("Numero", Value)
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return GetColumn("Valor")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor", Value)
        End Set
    End Property

End Class
