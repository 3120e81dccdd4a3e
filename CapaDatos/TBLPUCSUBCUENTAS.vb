''' <summary>
''' The TBLPUCSUBCUENTAS table.
''' </summary>
Public Class TBLPUCSUBCUENTAS
    Inherits SqlClientEntity

    ''' <summary>
    ''' Table TBLPUCSUBCUENTAS, keyed by CODIGO alone, on the connection string in
    ''' Conectar.Conexion.
    ''' </summary>
    Public Sub New()
        MyBase.New("TBLPUCSUBCUENTAS", Nothing, New String() {"CODIGO"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' The text column here is DENOMINACION, not NOMBRE. Where offers it and CODIGO, but has no
    ''' parameters for CLASE, CUENTA or GRUPO.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property CODIGO As WhereParameter = Add("CODIGO")
        Public ReadOnly Property DENOMINACION As WhereParameter = Add("DENOMINACION")
    End Class

    ''' <summary>
    ''' One text key value for the one-element key array set in the constructor.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal CODIGO As String) As Boolean
        Return LoadByKeys(CODIGO)
    End Function

    ''' <summary>
    ''' CLASE, CUENTA and GRUPO are plain text columns read and written by name. They cannot be
    ''' filtered through Where.
    ''' </summary>
    Public Property CLASE() As String
        Get
            Return GetColumn("CLASE")
        End Get
        Set(ByVal Value As String)
            SetColumn("CLASE", Value)
        End Set
    End Property

    Public Property CODIGO() As String
        Get
            Return GetColumn("CODIGO")
        End Get
        Set(ByVal Value As String)
            SetColumn("CODIGO", Value)
        End Set
    End Property

    Public Property CUENTA() As String
        Get
            Return GetColumn("CUENTA")
        End Get
        Set(ByVal Value As String)
            SetColumn("CUENTA", Value)
        End Set
    End Property

    ''' <summary>
    ''' The same literal "DENOMINACION" appears in Add, GetColumn and SetColumn. A typo in any one
    ''' of them is not caught by the compiler.
    ''' </summary>
    Public Property DENOMINACION() As String
        Get
            Return GetColumn("DENOMINACION")
        End Get
        Set(ByVal Value As String)
            SetColumn("DENOMINACION", Value)
        End Set
    End Property

    Public Property GRUPO() As String
        Get
            Return GetColumn("GRUPO")
        End Get
        Set(ByVal Value As String)
            SetColumn("GRUPO", Value)
        End Set
    End Property

End Class
