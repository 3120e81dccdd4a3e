''' <summary>
''' The TBLPLANSEPARE table.
''' </summary>
Public Class TBLPLANSEPARE
    Inherits SqlClientEntity

    Public Sub New()
        ' Keyed on the text column Numero alone, with Nothing as the second base argument, like
        ' the other text-keyed tables.
        MyBase.New("TBLPLANSEPARE", Nothing, New String() {"Numero"})
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' One WhereColumns per instance, registered through Track when the object is built.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        ''' <summary>
        ''' Filters exist only for Nit and Numero, the same two names ColumnNames offers.
        ''' </summary>
        Public ReadOnly Property Nit As WhereParameter = Add("Nit")
        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

    Public Class ColumnNames
        Public Const Nit As String = "Nit"
        Public Const Numero As String = "Numero"
    End Class

    Public Function LoadByPrimaryKey(ByVal Numero As String) As Boolean
        ' LoadByKeys gets the Numero text as the value of the single key column.
        Return LoadByKeys(Numero)
    End Function

    Public Property Bodega() As String
        Get
            Return GetColumn("Bodega")
        End Get
        Set(ByVal Value As String)
            SetColumn("Bodega", Value)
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

    ''' <summary>
    ''' Iva, Total, TotalAbonado and Valor are independent Decimal columns. Each setter writes only
    ''' its own column, so setting one never updates another.
    ''' </summary>
    Public Property Iva() As Decimal
        Get
            Return GetColumn("Iva")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Iva", Value)
        End Set
    End Property

    Public Property Nit() As String
        Get
            Return GetColumn("Nit")
        End Get
        Set(ByVal Value As String)
            SetColumn("Nit", Value)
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

    Public Property Total() As Decimal
        Get
            Return GetColumn("Total")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("Total", Value)
        End Set
    End Property

    ''' <summary>
    ''' TotalAbonado is stored as given. Nothing here compares it with Total, so a caller can record
    ''' a value above the total.
    ''' </summary>
    Public Property TotalAbonado() As Decimal
        Get
            Return GetColumn("TotalAbonado")
        End Get
        Set(ByVal Value As Decimal)
            SetColumn("TotalAbonado", Value)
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
