''' <summary>
''' The CaracteristicasCable table.
''' </summary>
Public Class CaracteristicasCableDAL
    Inherits SqlClientEntity

    Public Sub New()
        ' Binds the instance to the CaracteristicasCable table, with Consecutivo as its single key
        ' column; that single key is why LoadByPrimaryKey hands one value to LoadByKeys.
        MyBase.New("CaracteristicasCable", "Consecutivo", New String() {"Consecutivo"})
        ' Copies Conectar.Conexion at construction time. While no value has been set, Conexion
        ' falls back to the MiConnectionString configuration entry.
        ConnectionString = Conectar.Conexion
    End Sub

    ''' <summary>
    ''' Exposes filters for Consecutivo and Descripcion only; Caracteristica, Elemento, Referencia
    ''' and Fecha have no WhereParameter here.
    ''' </summary>
    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Consecutivo As WhereParameter = Add("Consecutivo")
        Public ReadOnly Property Descripcion As WhereParameter = Add("Descripcion")
    End Class

    ''' <summary>
    ''' Only the key column has a constant here. The literals in the properties below must be kept
    ''' in step with it and with the table.
    ''' </summary>
    Public Class ColumnNames
        Public Const Consecutivo As String = "Consecutivo"
    End Class

    Public Function LoadByPrimaryKey(ByVal Consecutivo As Integer) As Boolean
        Return LoadByKeys(Consecutivo)
    End Function

    ''' <summary>
    ''' Each property reads and writes the column whose literal it passes, so renaming a column
    ''' means changing both the getter and the setter strings.
    ''' </summary>
    Public Property Caracteristica() As String
        Get
            Return GetColumn("Caracteristica")
        End Get
        Set(ByVal Value As String)
            SetColumn("Caracteristica", Value)
        End Set
    End Property

    Public Property Consecutivo() As Integer
        Get
            Return GetColumn("Consecutivo")
        End Get
        Set(ByVal Value As Integer)
            SetColumn("Consecutivo", Value)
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

    Public Property Elemento() As String
        Get
            Return GetColumn("Elemento")
        End Get
        Set(ByVal Value As String)
            SetColumn("Elemento", Value)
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

    Public Property Referencia() As String
        Get
            Return GetColumn("Referencia")
        End Get
        Set(ByVal Value As String)
            SetColumn("Referencia", Value)
        End Set
    End Property

End Class
