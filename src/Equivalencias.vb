' Maintains equivalence records, each a reference with a name and a quantity, in TBLEQUIVALENCIAS
' through a dOOdads entity. Insertar, Modificar and Eliminar write the current field values or
' remove a row by reference, and CargarEquivalencia fills the fields from a stored row so they can
' be edited and saved with Modificar. The listing functions return matches by substring or by
' leading text.
Imports System.Data
Imports CapaDatos
Imports MyGeneration.dOOdads


Public Class Equivalencias

#Region "Atributos"

    Dim _Referencia As String
    Dim _Nombre As String
    Dim _Cantidad As Decimal

#End Region

#Region "Propiedades"

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal Value As String)
            _Referencia = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Decimal)
            _Cantidad = Value
        End Set
    End Property

#End Region

#Region "Metodos"

    Sub Insertar()

        Dim Eq As New TBLEQUIVALENCIAS

        With Eq
            .AddNew()
            .REFERENCIA = _Referencia
            .NOMBRE = _Nombre
            .CANTIDAD = _Cantidad
            .Save()
        End With

    End Sub

    ''' <summary>
    ''' The reference is the key and stays unchanged; only name and quantity are replaced by the
    ''' field values.
    ''' </summary>
    Sub Modificar(ByVal Referencia As String)

        Dim Eq As New TBLEQUIVALENCIAS

        With Eq
            .LoadByPrimaryKey(Referencia)
            .NOMBRE = _Nombre
            .CANTIDAD = _Cantidad
            .Save()
        End With


    End Sub

    ''' <summary>
    ''' MarkAsDeleted only flags the loaded row; the delete reaches the table when Save runs.
    ''' </summary>
    Sub Eliminar(ByVal Referencia As String)

        Dim Eq As New TBLEQUIVALENCIAS

        With Eq
            .LoadByPrimaryKey(Referencia)
            'aqui se elimina
            .MarkAsDeleted()
            .Save()
        End With


    End Sub

    Function ValidarExistencia(ByVal Referencia As String) As Boolean

        Dim Eq As New TBLEQUIVALENCIAS
        Eq.LoadByPrimaryKey(Referencia)

        If Eq.RowCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Function ListarTodos() As DataTable
        Dim Eq As New TBLEQUIVALENCIAS

        With Eq
            .Query.AddOrderBy("REFERENCIA", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With


    End Function

    Function ListarPorReferencia(ByVal Referencia As String) As DataTable

        Dim Eq As New TBLEQUIVALENCIAS
        With Eq
            ' Substring match, e.g. "AB" finds "XAB1".
            .Where.REFERENCIA.Value = String.Format("%{0}%", Referencia)
            .Where.REFERENCIA.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("REFERENCIA", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With

    End Function

    Function ListarPorNombre(ByVal Nombre As String) As DataTable

        Dim Eq As New TBLEQUIVALENCIAS
        With Eq
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With

    End Function

    ''' <summary>
    ''' Matches names that start with the given text, e.g. "Ma" finds "Martillo" but not "Lima".
    ''' </summary>
    Function ListarPorLetra(ByVal Nombre As String) As DataTable

        Dim Eq As New TBLEQUIVALENCIAS
        With Eq
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy("NOMBRE", MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' Returns the entity's own underlying table rather than the copy ToTable makes in the
            ' other listings.
            Return .DefaultView.Table
        End With


    End Function

    ''' <summary>
    ''' Uses an equality filter on the reference instead of the primary-key load; the fields take
    ''' the values of the current row after the load.
    ''' </summary>
    Sub CargarEquivalencia(ByVal Referencia As String)

        Dim Eq As New TBLEQUIVALENCIAS

        With Eq
            .Where.REFERENCIA.Value = Referencia
            .Where.REFERENCIA.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Referencia = .REFERENCIA
            _Nombre = .NOMBRE
            _Cantidad = .CANTIDAD

        End With


    End Sub

#End Region

End Class
