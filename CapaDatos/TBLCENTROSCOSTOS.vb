''' <summary>
''' The TBLCENTROSCOSTOS table.
''' </summary>
Public Class TBLCENTROSCOSTOS
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds to TBLCENTROSCOSTOS with Nothing as the second argument and the String column
        ' CODIGO as the only key, then sets ConnectionString from Conectar.Conexion after the base
        ' has been built.
        MyBase.New("TBLCENTROSCOSTOS", Nothing, New String() {"CODIGO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Only CODIGO and NOMBRE can be filtered. None of the account-related columns below have a
    ''' WhereParameter.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        Public ReadOnly Property NOMBRE As WhereParameter = Add("NOMBRE")
    End Class

    Public Class ColumnNames
        ''' <summary>
        ''' Keep these constants equal to the literals used by the CODIGO and NOMBRE accessors,
        ''' because nothing enforces it.
        ''' </summary>
        Public Const CODIGO As String = "CODIGO"
        Public Const NOMBRE As String = "NOMBRE"
    End Class

    ''' <summary>
    ''' The single String argument matches the single key column declared in the constructor.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal CODIGO As String) As Boolean
        Return LoadByKeys(CODIGO)
    End Function

    Public Property CODIGO() As String
        Get
            Return GetColumn("CODIGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO", Value)
        End Set
    End Property

    ''' <summary>
    ''' COMPRAS and each of the String columns after it are read and written purely by their literal
    ''' name. A typo in either accessor would address a different or missing column.
    ''' </summary>
    Public Property COMPRAS() As String
        Get
            Return GetColumn("COMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("COMPRAS", Value)
        End Set
    End Property

    Public Property COSTOMERCANCIA() As String
        Get
            Return GetColumn("COSTOMERCANCIA")
        End Get
        Set(ByVal Value As String)
            SetColumn("COSTOMERCANCIA", Value)
        End Set
    End Property

    ''' <summary>
    ''' COSTOMERCANCIA and COSTOMERCANCIAAJUSTADO are separate columns, and no code here derives one
    ''' from the other.
    ''' </summary>
    Public Property COSTOMERCANCIAAJUSTADO() As String
        Get
            Return GetColumn("COSTOMERCANCIAAJUSTADO")
        End Get
        Set(ByVal Value As String)
            SetColumn("COSTOMERCANCIAAJUSTADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' CUENTAAJUSTECMV and CUENTAAJUSTEINVENTARIOS are independent text columns with no validation
    ''' in this class.
    ''' </summary>
    Public Property CUENTAAJUSTECMV() As String
        Get
            Return GetColumn("CUENTAAJUSTECMV")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTAAJUSTECMV", Value)
        End Set
    End Property

    Public Property CUENTAAJUSTEINVENTARIOS() As String
        Get
            Return GetColumn("CUENTAAJUSTEINVENTARIOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTAAJUSTEINVENTARIOS", Value)
        End Set
    End Property

    Public Property CUENTAENSAMBLADOS() As String
        Get
            Return GetColumn("CUENTAENSAMBLADOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTAENSAMBLADOS", Value)
        End Set
    End Property

    Public Property DESCUENTOCOMPRAS() As String
        Get
            Return GetColumn("DESCUENTOCOMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DESCUENTOCOMPRAS", Value)
        End Set
    End Property

    Public Property DESCUENTOVENTAS() As String
        Get
            Return GetColumn("DESCUENTOVENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DESCUENTOVENTAS", Value)
        End Set
    End Property

    Public Property DEVOLUCIONCOMPRAS() As String
        Get
            Return GetColumn("DEVOLUCIONCOMPRAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DEVOLUCIONCOMPRAS", Value)
        End Set
    End Property

    Public Property DEVOLUCIONVENTAS() As String
        Get
            Return GetColumn("DEVOLUCIONVENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("DEVOLUCIONVENTAS", Value)
        End Set
    End Property

    Public Property ENTRADASESPECIALES() As String
        Get
            Return GetColumn("ENTRADASESPECIALES")
        End Get
        Set(ByVal Value As String)
            SetColumn("ENTRADASESPECIALES", Value)
        End Set
    End Property

    Public Property INVENTARIOS() As String
        Get
            Return GetColumn("INVENTARIOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("INVENTARIOS", Value)
        End Set
    End Property

    ''' <summary>
    ''' INVENTARIOS and INVENTARIOSAJUSTADO are stored separately. Setting one does not change the
    ''' other.
    ''' </summary>
    Public Property INVENTARIOSAJUSTADO() As String
        Get
            Return GetColumn("INVENTARIOSAJUSTADO")
        End Get
        Set(ByVal Value As String)
            SetColumn("INVENTARIOSAJUSTADO", Value)
        End Set
    End Property

    ''' <summary>
    ''' NOMBRE appears in three places: this property, Where.NOMBRE and ColumnNames.NOMBRE. All
    ''' three must use the same literal.
    ''' </summary>
    Public Property NOMBRE() As String
        Get
            Return GetColumn("NOMBRE")
        End Get
        Set(ByVal Value As String)
            SetColumn("NOMBRE", Value)
        End Set
    End Property

    Public Property REMISIONES() As String
        Get
            Return GetColumn("REMISIONES")
        End Get
        Set(ByVal Value As String)
            SetColumn("REMISIONES", Value)
        End Set
    End Property

    Public Property SALIDASESPECIALES() As String
        Get
            Return GetColumn("SALIDASESPECIALES")
        End Get
        Set(ByVal Value As String)
            SetColumn("SALIDASESPECIALES", Value)
        End Set
    End Property

    ''' <summary>
    ''' TIPO is the only Integer column here, and the getter converts the stored value to Integer.
    ''' The class defines no allowed values for it.
    ''' </summary>
    Public Property TIPO() As Integer
        Get
            Return GetColumn("TIPO")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("TIPO", Value)
        End Set
    End Property

    Public Property TRASLADOS() As String
        Get
            Return GetColumn("TRASLADOS")
        End Get
        Set(ByVal Value As String)
            SetColumn("TRASLADOS", Value)
        End Set
    End Property

    Public Property VENTAS() As String
        Get
            Return GetColumn("VENTAS")
        End Get
        Set(ByVal Value As String)
            SetColumn("VENTAS", Value)
        End Set
    End Property

End Class
