' Keeps one VAT rate record in private fields and moves it to and from the TBLTARIFASIVA table.
' The record is a code, a decimal percentage and four pairs of account and detail strings, for
' purchases, sales, sales returns and purchase returns. Callers set the properties and then call
' Insertar or Modificar, or call CargarTarifaIva and then read the same properties. Each method
' creates its own TBLTARIFASIVA object, so only the ten fields carry state between calls. The
' record has no name field, so the listings sort and filter only by CODIGO.
Imports CapaDatos
Imports MyGeneration.dOOdads
Public Class TarifasIva

#Region "Atributos"

    Private _Codigo As String
    Private _Porcentaje As Decimal
    ''' <summary>
    ''' Each Cuenta or Devolucion field below is paired with a Detalle field. All four pairs are
    ''' copied between fields and columns with no check or change.
    ''' </summary>
    Private _CuentaCompras As String
    Private _DetalleCompras As String
    Private _CuentaVentas As String
    Private _DetalleVentas As String
    Private _DevolucionVentas As String
    Private _DetalleDevVentas As String
    Private _DevolucionCompras As String
    ''' <summary>
    ''' The column names match the property names in upper case, so adding a field means editing
    ''' Insertar, Modificar and CargarTarifaIva in the same way.
    ''' </summary>
    Private _DetalleDevCompras As String

#End Region

#Region "Propiedades"

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Valor As String)
            _Codigo = Valor
        End Set
    End Property

    ''' <summary>
    ''' A Decimal that defaults to 0, so a record saved without setting it stores a zero rate.
    ''' </summary>
    Public Property Porcentaje() As Decimal
        Get
            Return _Porcentaje
        End Get
        Set(ByVal Valor As Decimal)
            _Porcentaje = Valor
        End Set
    End Property

    Public Property CuentaCompras() As String
        Get
            Return _CuentaCompras
        End Get
        Set(ByVal Valor As String)
            _CuentaCompras = Valor
        End Set
    End Property

    Public Property DetalleCompras() As String
        Get
            Return _DetalleCompras
        End Get
        Set(ByVal Valor As String)
            _DetalleCompras = Valor
        End Set
    End Property

    Public Property CuentaVentas() As String
        Get
            Return _CuentaVentas
        End Get
        Set(ByVal Valor As String)
            _CuentaVentas = Valor
        End Set
    End Property

    Public Property DetalleVentas() As String
        Get
            Return _DetalleVentas
        End Get
        Set(ByVal Valor As String)
            _DetalleVentas = Valor
        End Set
    End Property

    Public Property DevolucionVentas() As String
        Get
            Return _DevolucionVentas
        End Get
        Set(ByVal Valor As String)
            _DevolucionVentas = Valor
        End Set
    End Property

    Public Property DetalleDevVentas() As String
        Get
            Return _DetalleDevVentas
        End Get
        Set(ByVal Valor As String)
            _DetalleDevVentas = Valor
        End Set
    End Property

    Public Property DevolucionCompras() As String
        Get
            Return _DevolucionCompras
        End Get
        Set(ByVal Valor As String)
            _DevolucionCompras = Valor
        End Set
    End Property

    Public Property DetalleDevCompras() As String
        Get
            Return _DetalleDevCompras
        End Get
        Set(ByVal Valor As String)
            _DetalleDevCompras = Valor
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Writes all ten fields to a new row, with _Codigo as its key, and saves it in one call.
    ''' </summary>
    Public Sub Insertar()
        Dim obj As New TBLTARIFASIVA
        With obj
            .AddNew()
            .CODIGO = _Codigo
            .PORCENTAJE = _Porcentaje
            .CUENTACOMPRAS = _CuentaCompras
            .DETALLECOMPRAS = _DetalleCompras
            .CUENTAVENTAS = _CuentaVentas
            .DETALLEVENTAS = _DetalleVentas
            .DEVOLUCIONVENTAS = _DevolucionVentas
            .DETALLEDEVVENTAS = _DetalleDevVentas
            .DEVOLUCIONCOMPRAS = _DevolucionCompras
            .DETALLEDEVCOMPRAS = _DetalleDevCompras
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Finds the row by the Codigo argument and overwrites the nine non-key columns. CODIGO is not
    ''' assigned, so the key of an existing rate never changes, even if _Codigo differs from the
    ''' argument.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim obj As New TBLTARIFASIVA
        With obj
            .LoadByPrimaryKey(Codigo)
            .PORCENTAJE = _Porcentaje
            .CUENTACOMPRAS = _CuentaCompras
            .DETALLECOMPRAS = _DetalleCompras
            .CUENTAVENTAS = _CuentaVentas
            .DETALLEVENTAS = _DetalleVentas
            .DEVOLUCIONVENTAS = _DevolucionVentas
            .DETALLEDEVVENTAS = _DetalleDevVentas
            .DEVOLUCIONCOMPRAS = _DevolucionCompras
            .DETALLEDEVCOMPRAS = _DetalleDevCompras
            .Save()
        End With
    End Sub


    ''' <summary>
    ''' Loads by key, marks the row deleted, and Save sends the delete. This object's fields are
    ''' left unchanged.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim obj As New TBLTARIFASIVA
        With obj
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when LoadByPrimaryKey found at least one row for the code.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim obj As New TBLTARIFASIVA
        obj.LoadByPrimaryKey(Codigo)
        If obj.RowCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ListarTodos() As DataTable
        Dim obj As New TBLTARIFASIVA
        With obj
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            ' With no where parameters set, Load reads every row, ordered by CODIGO.
            .Query.Load("AND")
            ' ToTable copies the view into a new DataTable, separate from obj.
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim obj As New TBLTARIFASIVA
        With obj
            ' "19" becomes "%19%" and matches any code that contains 19. An empty argument gives
            ' "%%", which matches every non-null code.
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy("CODIGO", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function

    Public Sub CargarTarifaIva(ByVal Codigo As String)
        Dim obj As New TBLTARIFASIVA
        With obj
            ' An exact match on CODIGO. The loaded row's ten columns then replace all the private
            ' fields, so properties set earlier are overwritten.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = WhereParameter.Operand.Equal
            .Query.Load("AND")
            _Codigo = .CODIGO
            _Porcentaje = .PORCENTAJE
            _CuentaCompras = .CUENTACOMPRAS
            _DetalleCompras = .DETALLECOMPRAS
            _CuentaVentas = .CUENTAVENTAS
            _DetalleVentas = .DETALLEVENTAS
            _DevolucionVentas = .DEVOLUCIONVENTAS
            _DetalleDevVentas = .DETALLEDEVVENTAS
            _DevolucionCompras = .DEVOLUCIONCOMPRAS
            _DetalleDevCompras = .DETALLEDEVCOMPRAS
        End With
    End Sub

#End Region

End Class
