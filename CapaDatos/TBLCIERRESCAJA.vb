''' <summary>
''' The TBLCIERRESCAJA table.
''' </summary>
Public Class TBLCIERRESCAJA
    Inherits SqlClientEntity

    Public Sub New()
        ' Uses Id both as the second base argument and as the only key column, then sets
        ' ConnectionString once the base constructor is done.
        MyBase.New("TBLCIERRESCAJA", "Id", New String() {"Id"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Where filters on Final and Terminal but not on Id. Lookups by Id go through LoadByPrimaryKey
    ''' instead.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Final As WhereParameter = Add("Final")
        Public ReadOnly Property Terminal As WhereParameter = Add("Terminal")
    End Class

    ''' <summary>
    ''' Passes the Integer Id to LoadByKeys as the single key value.
    ''' </summary>
    Public Function LoadByPrimaryKey(ByVal Id As Integer) As Boolean
        Return LoadByKeys(Id)
    End Function

    ''' <summary>
    ''' Fecha_final and Fecha_inicial are Date columns, distinct from the String columns Final and
    ''' Inicial.
    ''' </summary>
    Public Property Fecha_final() As Date
        Get
            Return GetColumn("Fecha_final")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha_final", Value)
        End Set
    End Property

    Public Property Fecha_inicial() As Date
        Get
            Return GetColumn("Fecha_inicial")
        End Get
        Set(ByVal Value As Date)
            SetColumn("Fecha_inicial", Value)
        End Set
    End Property

    ''' <summary>
    ''' Final is text and is also filterable through Where.Final, so its literal must match in both
    ''' places.
    ''' </summary>
    Public Property Final() As String
        Get
            Return GetColumn("Final")
        End Get
        Set(ByVal Value As String)
            SetColumn("Final", Value)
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

    Public Property Inicial() As String
        Get
            Return GetColumn("Inicial")
        End Get
        Set(ByVal Value As String)
            SetColumn("Inicial", Value)
        End Set
    End Property

    Public Property Terminal() As String
        Get
            Return GetColumn("Terminal")
        End Get
        Set(ByVal Value As String)
            SetColumn("Terminal", Value)
        End Set
    End Property

    Public Property Usuario() As String
        Get
            Return GetColumn("Usuario")
        End Get
        Set(ByVal Value As String)
            SetColumn("Usuario", Value)
        End Set
    End Property

    ''' <summary>
    ''' Converted to Decimal on read, so the stored value must be convertible to Decimal.
    ''' </summary>
    Public Property Valor_base() As Decimal
        Get
            Return GetColumn("Valor_base")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Valor_base", Value)
        End Set
    End Property

    ''' <summary>
    ''' Vendedor and Usuario are separate text columns, each set independently.
    ''' </summary>
    Public Property Vendedor() As String
        Get
            Return GetColumn("Vendedor")
        End Get
        Set(ByVal Value As String)
            SetColumn("Vendedor", Value)
        End Set
    End Property

End Class
