' Stand-in for the MyGeneration dOOdads ORM, which no package registry serves: only the members
' that CapaNegocio and CapaDatos call, written from those callers.

''' <summary>
''' One column's condition in an entity's Where. It takes part in the next Query.Load once its
''' Value or Operator has been set.
''' </summary>
Public Class WhereParameter

    Public Enum Operand
        Equal
        NotEqual
        GreaterThan
        GreaterThanOrEqual
        LessThan
        LessThanOrEqual
        [Like]
        Like_ = [Like]
        NotLike
        IsNull
        IsNotNull
    End Enum

    Public Enum Dir
        ASC
        DESC
    End Enum

    Friend ReadOnly Column As String
    Friend IsUsed As Boolean

    Public Sub New(ByVal Column As String)
        Me.Column = Column
    End Sub

    Private _Value As Object
    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal Value As Object)
            _Value = Value
            IsUsed = True
        End Set
    End Property

    Private _Operator As Operand = Operand.Equal
    Public Property [Operator]() As Operand
        Get
            Return _Operator
        End Get
        Set(ByVal Value As Operand)
            _Operator = Value
            IsUsed = True
        End Set
    End Property

    ''' <summary>The T-SQL condition, with its value added to the command as a parameter.</summary>
    Friend Function ToSql(ByVal Command As SqlCommand) As String
        Dim Name As String = "@W" & Command.Parameters.Count
        Dim Sql As String
        Select Case _Operator
            Case Operand.IsNull : Return "[" & Column & "] IS NULL"
            Case Operand.IsNotNull : Return "[" & Column & "] IS NOT NULL"
            Case Operand.NotEqual : Sql = " <> "
            Case Operand.GreaterThan : Sql = " > "
            Case Operand.GreaterThanOrEqual : Sql = " >= "
            Case Operand.LessThan : Sql = " < "
            Case Operand.LessThanOrEqual : Sql = " <= "
            Case Operand.Like : Sql = " LIKE "
            Case Operand.NotLike : Sql = " NOT LIKE "
            Case Else : Sql = " = "
        End Select
        Command.Parameters.AddWithValue(Name, If(_Value, DBNull.Value))
        Return "[" & Column & "]" & Sql & Name
    End Function

End Class

''' <summary>
''' Base of an entity's Where: one WhereParameter a column, made by Add.
''' </summary>
Public Class WhereClause

    Friend ReadOnly Parameters As New List(Of WhereParameter)

    Protected Function Add(ByVal Column As String) As WhereParameter
        Dim Parameter As New WhereParameter(Column)
        Parameters.Add(Parameter)
        Return Parameter
    End Function

End Class

''' <summary>
''' An entity's Query: the order and row limit of its next Load, with the entity's Where as filter.
''' </summary>
Public Class DynamicQuery

    Private ReadOnly Entity As SqlClientEntity
    Private ReadOnly OrderBy As New List(Of String)

    ''' <summary>How many rows Load reads at most; 0 or less reads them all.</summary>
    Public Top As Integer

    Friend Sub New(ByVal Entity As SqlClientEntity)
        Me.Entity = Entity
    End Sub

    Public Sub AddOrderBy(ByVal Column As String, Optional ByVal Direction As WhereParameter.Dir = WhereParameter.Dir.ASC)
        OrderBy.Add("[" & Column & "] " & Direction.ToString())
    End Sub

    ''' <summary>Loads the rows that meet the used Where conditions, joined by Conjunction.</summary>
    Public Function Load(Optional ByVal Conjunction As String = "AND") As Boolean
        Dim Command As New SqlCommand()
        Dim Conditions As New List(Of String)
        If Entity.WhereParameters IsNot Nothing Then
            For Each Parameter As WhereParameter In Entity.WhereParameters.Parameters
                If Parameter.IsUsed Then Conditions.Add(Parameter.ToSql(Command))
            Next
        End If
        Command.CommandText = "SELECT " & If(Top > 0, "TOP " & Top & " ", "") & "* FROM [" & Entity.TableName & "]" &
            If(Conditions.Count > 0, " WHERE " & String.Join(" " & Conjunction & " ", Conditions), "") &
            If(OrderBy.Count > 0, " ORDER BY " & String.Join(", ", OrderBy), "")
        Return Entity.Load(Command)
    End Function

End Class
