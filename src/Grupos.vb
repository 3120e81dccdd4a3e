' Keeps one group record (code, name, TarifaIva, Retencion, ReteIca and Orden) in private fields
' and persists it to TBLGRUPOS through the CapaDatos entity. It follows the same pattern as
' FormasPagos: set the properties and call Insertar, or call CargarGrupo to fill the fields and
' then Modificar to write them back under the same code. Each method creates its own entity, so no
' query state survives between calls. Listings come back as DataTables filtered with LIKE or
' unfiltered.
Imports System.Data
Imports CapaDatos

Public Class Grupos

#Region "Propiedades"

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As String)
            _Codigo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    ''' <summary>
    ''' TarifaIva, Retencion and ReteIca are held as strings and written to the table unchanged,
    ''' with no parsing or range check here.
    ''' </summary>
    Private _TarifaIva As String
    Public Property TarifaIva() As String
        Get
            Return _TarifaIva
        End Get
        Set(ByVal Value As String)
            _TarifaIva = Value
        End Set
    End Property

    Private _Retencion As String
    Public Property Retencion() As String
        Get
            Return _Retencion
        End Get
        Set(ByVal Value As String)
            _Retencion = Value
        End Set
    End Property

    Private _ReteIca As String
    Public Property ReteIca() As String
        Get
            Return _ReteIca
        End Get
        Set(ByVal Value As String)
            _ReteIca = Value
        End Set
    End Property

    ''' <summary>
    ''' Orden is stored and loaded, but ListarTodos sorts by CODIGO, not by Orden.
    ''' </summary>
    Private _Orden As Integer
    Public Property Orden() As Integer
        Get
            Return _Orden
        End Get
        Set(ByVal Value As Integer)
            _Orden = Value
        End Set
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Inserts a row from all six fields, so they must be set beforehand; unset strings go in as
    ''' Nothing and Orden as 0.
    ''' </summary>
    Public Sub Insertar()
        With New TBLGRUPOS
            .AddNew()
            .CODIGO = _Codigo
            .NOMBRE = _Nombre
            .TARIFAIVA = _TarifaIva
            .RETENCION = _Retencion
            .RETEICA = _ReteIca
            .ORDEN = _Orden
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Finds the row by the Codigo argument and overwrites every column except CODIGO, so a code
    ''' cannot be changed through this method.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        With New TBLGRUPOS
            .LoadByPrimaryKey(Codigo)
            .NOMBRE = _Nombre
            .TARIFAIVA = _TarifaIva
            .RETENCION = _Retencion
            .RETEICA = _ReteIca
            .ORDEN = _Orden
            .Save()
        End With
    End Sub

    Public Sub Eliminar(ByVal Codigo As String)
        With New TBLGRUPOS
            .LoadByPrimaryKey(Codigo)
            ' Unlike Gastos.Eliminar, this is a real delete: the row is flagged by MarkAsDeleted
            ' and removed from the table by Save.
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        With New TBLGRUPOS
            .LoadByPrimaryKey(Codigo)
            ' The key lookup returns one row or none, so the result is true exactly when the code
            ' exists.
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        With New TBLGRUPOS
            ' Groups are listed by code, whereas FormasPagos and Lineas list theirs by name.
            .Query.AddOrderBy(TBLGRUPOS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        With New TBLGRUPOS
            ' Contains match on the code: "2" becomes "%2%" and matches "12" or "200".
            .Where.CODIGO.Value = String.Format("%{0}%", Codigo)
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLGRUPOS.ColumnNames.CODIGO, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorNombre(ByVal Nombre As String) As DataTable
        With New TBLGRUPOS
            .Where.NOMBRE.Value = String.Format("%{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLGRUPOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        With New TBLGRUPOS
            ' Prefix match: "Be" becomes "Be%", so only names starting with those letters are
            ' returned.
            .Where.NOMBRE.Value = String.Format("{0}%", Nombre)
            .Where.NOMBRE.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(TBLGRUPOS.ColumnNames.NOMBRE, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()

            ' Returns the entity's underlying table itself rather than the detached copy that
            ' ToTable gives in the other lists.
            Return .DefaultView.Table
        End With
    End Function

    Public Sub CargarGrupo(ByVal Codigo As String)

        With New TBLGRUPOS
            ' Loads by an equality filter on CODIGO instead of LoadByPrimaryKey, then copies the
            ' loaded row's six columns into the fields.
            .Where.CODIGO.Value = Codigo
            .Where.CODIGO.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()

            _Codigo = .CODIGO
            _Nombre = .NOMBRE
            _TarifaIva = .TARIFAIVA
            _Retencion = .RETENCION
            _ReteIca = .RETEICA
            _Orden = .ORDEN
        End With

    End Sub

#End Region

End Class
