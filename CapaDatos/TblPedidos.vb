''' <summary>
''' The TBLPEDIDOS table.
''' </summary>
Public Class TblPedidos
    Inherits SqlClientEntity

    Public Sub New()
        ' Nothing is passed for both the second argument and the key list, and no LoadByPrimaryKey
        ' is declared, so rows are picked through Where.Numero.
        MyBase.New("TBLPEDIDOS", Nothing, Nothing)
        ConnectionString = Conectar.Conexion
    End Sub

    Public ReadOnly Property Where As WhereColumns = Track(New WhereColumns())

    Public Class WhereColumns
        Inherits WhereClause

        Public ReadOnly Property Numero As WhereParameter = Add("Numero")
    End Class

End Class
