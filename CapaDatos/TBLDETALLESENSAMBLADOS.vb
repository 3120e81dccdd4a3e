''' <summary>
''' The TBLDETALLESENSAMBLADOS table.
''' </summary>
Public Class TBLDETALLESENSAMBLADOS
    Inherits SqlClientEntity

    ''' <summary>
    ''' The table name, "Id" and a one-element key array go to the base class. That array's single
    ''' name is what LoadByPrimaryKey's one argument is matched against.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLDETALLESENSAMBLADOS", "Id", New String() {"Id"})
        ' The connection string is copied from Conectar.Conexion per instance at construction, so
        ' each object keeps the value current at the time it was built.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Created by the initializer after MyBase.New has run and before ConnectionString is set, then
    ''' registered through Track.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    ''' <summary>
    ''' Numero is the only filter column exposed here. Filtering on Referencia, Proveedor or Orden
    ''' through Where would first need an Add for that column.
    ''' </summary>
    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    ''' <summary>
    ''' Id is the sole key value. For example, LoadByPrimaryKey(12) asks for the row whose Id is 12,
    ''' and the Boolean from LoadByKeys is returned as is.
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

    ''' <summary>
    ''' Literal casing in this class is mixed: "CCOSTOS" and "DESCUENTO" are upper case, while
    ''' "Cantidad" and "Color" are not. Each accessor must keep the exact string that the table
    ''' uses.
    ''' </summary>
    Public Property CCOSTOS() As String
        Get
            Return GetColumn("CCOSTOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CCOSTOS", Value)
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return GetColumn("Cantidad")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Cantidad", Value)
        End Set
    End Property

    Public Property Color() As String
        Get
            Return GetColumn("Color")
        End Get
        Set(ByVal Value As String)
            SetColumn("Color", Value)
        End Set
    End Property

    ''' <summary>
    ''' DESCUENTO, Cantidad and PRECIOVENTA are separate Decimal columns. No net price or discount
    ''' is computed from them in this class.
    ''' </summary>
    Public Property DESCUENTO() As Decimal
        Get
            Return GetColumn("DESCUENTO")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("DESCUENTO", Value)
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

    Public Property Id() As Integer
        Get
            Return GetColumn("Id")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Id", Value)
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

    Public Property Observacion() As String
        Get
            Return GetColumn("Observacion")
        End Get
        Set(ByVal Value As String)
            SetColumn("Observacion", Value)
        End Set
    End Property

    ''' <summary>
    ''' Orden is an ordinary Integer column, separate from the Id key. Setting it has no effect on
    ''' which row LoadByPrimaryKey finds.
    ''' </summary>
    Public Property Orden() As Integer
        Get
            Return GetColumn("Orden")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Orden", Value)
        End Set
    End Property

    Public Property PRECIOVENTA() As Decimal
        Get
            Return GetColumn("PRECIOVENTA")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("PRECIOVENTA", Value)
        End Set
    End Property

    Public Property Proveedor() As String
        Get
            Return GetColumn("Proveedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Proveedor", Value)
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
        End Set
    End Property

End Class
