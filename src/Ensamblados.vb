' Holds the header of an assembly record from TBLENSAMBLADOS in private fields exposed as
' properties, and moves it to and from the table through the dOOdads entity. InsertarEncabezado
' writes a new row from the fields. CargarEncabezado, CargarEncabezadoReferencia and
' ValidarEncabezadoReferencia fill the fields from a stored row, which ModificarEncabezado can
' then write back by number. Each method creates its own TBLENSAMBLADOS, so the only state shared
' between calls is this object's fields. Two helpers hand an SQL text or table name to
' TBLRECIBOSCAJA to get generic DataTables.
Imports CapaDatos
Imports CapaDatos.TBLENSAMBLADOS
Imports MyGeneration.dOOdads
Imports CapaDatos.TBLITEM_ENSAMBLADOS
Imports System.Data


Public Class Ensamblados

    Dim _Numero As String
    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property

    Dim _Referencia As String
    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Dim _Anulado As Boolean
    Public Property Anulado() As Boolean
        Get
            Return _Anulado
        End Get
        Set(ByVal value As Boolean)
            _Anulado = value
        End Set
    End Property

    Dim _FechaCreacion As Date
    Public Property FechaCreacion() As Date
        Get
            Return _FechaCreacion
        End Get
        Set(ByVal Value As Date)
            _FechaCreacion = Value
        End Set
    End Property
    Dim _ClaveUsuario As String
    Public Property ClaveUsuario() As String
        Get
            Return _ClaveUsuario
        End Get
        Set(ByVal Value As String)
            _ClaveUsuario = Value
        End Set
    End Property

    Dim _TrasladoGM As Integer
    Public Property TrasladoGM() As Integer
        Get
            Return _TrasladoGM
        End Get
        Set(ByVal Value As Integer)
            _TrasladoGM = Value
        End Set
    End Property

    Dim _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Dim _Valor As Decimal
    Public Property Valor() As Decimal
        Get
            Return _Valor
        End Get
        Set(ByVal Value As Decimal)
            _Valor = Value
        End Set
    End Property

    Dim _CodigoConsecutivo As String
    Public Property CodigoConsecutivo() As String
        Get
            Return _CodigoConsecutivo
        End Get
        Set(ByVal Value As String)
            _CodigoConsecutivo = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the header fields, Numero and CodigoConsecutivo included, as a new row. Call
    ''' ValidarExistencia first if Numero may already exist.
    ''' </summary>
    Public Sub InsertarEncabezado()

        Dim X As New TBLENSAMBLADOS
        With X
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Anulado = _Anulado
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .Descripcion = _Descripcion
            .Valor = _Valor
            .CodigoConsecutivo = _CodigoConsecutivo
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Overwrites the loaded row's columns except Numero and CodigoConsecutivo, which keep their
    ''' stored values. Unset fields replace stored data with their defaults, so load with
    ''' CargarEncabezado first.
    ''' </summary>
    Public Sub ModificarEncabezado(ByVal Numero As String)
        Dim X As New TBLENSAMBLADOS
        With X
            .LoadByPrimaryKey(Numero)
            .Anulado = _Anulado
            .FECHACREACION = _FechaCreacion
            .CLAVEUSUARIO = _ClaveUsuario
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The argument goes to LoadByPrimaryKey, so it must be the header's primary key value despite
    ''' its name. The row is removed only when Save runs.
    ''' </summary>
    Public Sub Eliminar(ByVal Referencia As String)
        Dim X As New TBLENSAMBLADOS
        With X
            .LoadByPrimaryKey(Referencia)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub


    Public Function ValidarExistencia(ByVal Numero As String) As Boolean
        Dim X As New TBLENSAMBLADOS
        X.LoadByPrimaryKey(Numero)
        If X.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable

        Dim x As New TBLENSAMBLADOS
        With x
            ' Newest-first listing: with no filter, every header is returned ordered by numero
            ' descending.
            .Query.AddOrderBy("numero", WhereParameter.Dir.DESC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With

    End Function
    Public Function ListarPorNumero(ByVal Numero As String) As DataTable

        Dim x As New TBLENSAMBLADOS
        With x
            ' Contains search on the number. For example, "12" becomes "%12%" and matches "0120"
            ' or "512".
            .Where.Numero.Value = String.Format("%{0}%", Numero)
            .Where.Numero.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("numero", WhereParameter.Dir.ASC)
            .Query.Load()

            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Copies the row found by primary key into all header fields.
    ''' </summary>
    Public Sub CargarEncabezado(ByVal Numero As String)
        Dim X As New TBLENSAMBLADOS
        With X
            .LoadByPrimaryKey(Numero)

            _Numero = .Numero
            _Referencia = .Referencia
            _Anulado = .Anulado
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _Descripcion = .Descripcion
            _Valor = .Valor
            _CodigoConsecutivo = .CodigoConsecutivo
        End With
    End Sub

    ''' <summary>
    ''' Uses Like without adding wildcards, so the argument matches as written unless the caller
    ''' includes % or _. The fields are taken from the first matching row in referencia order.
    ''' </summary>
    Public Sub CargarEncabezadoReferencia(ByVal Referencia As String)
        Dim X As New TBLENSAMBLADOS
        With X
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("referencia", WhereParameter.Dir.ASC)
            .Query.Load()

            _Numero = .Numero
            _Referencia = .Referencia
            _Anulado = .Anulado
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _Descripcion = .Descripcion
            _Valor = .Valor
            _CodigoConsecutivo = .CodigoConsecutivo
        End With
    End Sub
    Public Function ValidarEncabezadoReferencia(ByVal Referencia As String) As Boolean

        Dim X As New TBLENSAMBLADOS
        With X
            .Where.Referencia.Value = Referencia
            .Where.Referencia.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("referencia", WhereParameter.Dir.ASC)
            .Query.Load()
            ' Returning here leaves the fields untouched when nothing matches.
            ' CargarEncabezadoReferencia has no such check.
            If .RowCount = 0 Then
                Return False
            End If

            _Numero = .Numero
            _Referencia = .Referencia
            _Anulado = .Anulado
            _FechaCreacion = .FECHACREACION
            _ClaveUsuario = .CLAVEUSUARIO
            _Descripcion = .Descripcion
            _Valor = .Valor
            _CodigoConsecutivo = .CodigoConsecutivo

        End With


        ' Only reached when rows were found, so this returns True.
        If X.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Delegates to TBLRECIBOSCAJA, which runs the given SQL text and names the resulting table
    ''' NombreTabla.
    ''' </summary>
    Public Function CargarTablaGenerica(ByVal Sql As String, ByVal NombreTabla As String) As DataTable
        Dim y As New CapaDatos.TBLRECIBOSCAJA
        Return y.CargarDataTableGenerico(Sql, NombreTabla)
    End Function
    ''' <summary>
    ''' Delegates the column lookup for NombreTabla to TBLRECIBOSCAJA and returns its DataTable
    ''' unchanged.
    ''' </summary>
    Public Function NombreColumnasGenerico(ByVal NombreTabla As String) As DataTable
        Dim y As New CapaDatos.TBLRECIBOSCAJA
        Return y.NombreColumnasGenerico(NombreTabla)
    End Function
End Class
