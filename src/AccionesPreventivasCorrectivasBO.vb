' Holds one record of twelve values in private fields and moves it to and from an
' AccionesPreventivasCorrectivasDAL data object. Callers set the properties and then call Insertar
' or Modificar, or call Cargar to fill the properties from a stored row. Every method builds its
' own DAL instance, so the only state carried between calls is this object's private fields.
' Lookups either load by primary key or build a LIKE filter ordered by Consecutivo, and the list
' methods return a DataTable copied from the DAL's default view.
Imports Microsoft.VisualBasic
Imports CapaDatos
Imports MyGeneration.dOOdads

Public Class AccionesPreventivasCorrectivasBO


#Region "Propiedades"
    ''' <summary>
    ''' Consecutivo is the key that Cargar fills in, but Insertar and Modificar never write it, so
    ''' setting it only changes what ListarPorCodigo searches for.
    ''' </summary>
    Private _Consecutivo As Int32
    Private _Fecha As DateTime
    Private _TipoAccion As String
    Private _ProblemaReal As String
    Private _TipoCausa As String
    Private _ExplicacionCausa As String
    Private _Correccion As String
    Private _AccionCorrectivaPreventiva As String
    Private _Empleado As String
    Private _FechaEjecucion As Datetime
    Private _Observacion As String
    ''' <summary>
    ''' Eficaz is copied as an Integer to and from the DAL column, and no range is checked here.
    ''' </summary>
    Private _Eficaz As Integer

    Public Property Consecutivo() As Int32
        Get
            Return _Consecutivo
        End Get
        Set(ByVal value As Int32)
            _Consecutivo = value
        End Set
    End Property

    Public Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
        Set(ByVal value As DateTime)
            _Fecha = value
        End Set
    End Property

    Public Property TipoAccion() As String
        Get
            Return _TipoAccion
        End Get
        Set(ByVal value As String)
            _TipoAccion = value
        End Set
    End Property

    Public Property ProblemaReal() As String
        Get
            Return _ProblemaReal
        End Get
        Set(ByVal value As String)
            _ProblemaReal = value
        End Set
    End Property

    Public Property TipoCausa() As String
        Get
            Return _TipoCausa
        End Get
        Set(ByVal value As String)
            _TipoCausa = value
        End Set
    End Property

    Public Property ExplicacionCausa() As String
        Get
            Return _ExplicacionCausa
        End Get
        Set(ByVal value As String)
            _ExplicacionCausa = value
        End Set
    End Property

    Public Property Correccion() As String
        Get
            Return _Correccion
        End Get
        Set(ByVal value As String)
            _Correccion = value
        End Set
    End Property

    Public Property AccionCorrectivaPreventiva() As String
        Get
            Return _AccionCorrectivaPreventiva
        End Get
        Set(ByVal value As String)
            _AccionCorrectivaPreventiva = value
        End Set
    End Property

    Public Property Empleado() As String
        Get
            Return _Empleado
        End Get
        Set(ByVal value As String)
            _Empleado = value
        End Set
    End Property

    Public Property FechaEjecucion() As DateTime
        Get
            Return _FechaEjecucion
        End Get
        Set(ByVal value As DateTime)
            _FechaEjecucion = value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Public Property Eficaz() As Integer
        Get
            Return _Eficaz
        End Get
        Set(ByVal value As Integer)
            _Eficaz = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Starts a row with AddNew, copies every field except Consecutivo onto it and writes it with
    ''' Save, so the new row's key is not taken from this object.
    ''' </summary>
    Public Sub Insertar()
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            .AddNew()
            .Fecha = _Fecha
            .TipoAccion = _TipoAccion
            .ProblemaReal = _ProblemaReal
            .TipoCausa = _TipoCausa
            .ExplicacionCausa = _ExplicacionCausa
            .Correccion = _Correccion
            .AccionCorrectivaPreventiva = _AccionCorrectivaPreventiva
            .Empleado = _Empleado
            .FechaEjecucion = _FechaEjecucion
            .Observacion = _Observacion
            .Eficaz = _Eficaz

            .Save()
        End With
    End Sub
    ''' <summary>
    ''' The row is chosen by the Consecutivo argument, not the property, and all eleven non-key
    ''' columns are overwritten. Fields the caller never set still hold their defaults (Nothing, 0
    ''' or the minimum DateTime) and are assigned as they are.
    ''' </summary>
    Public Sub Modificar(ByVal Consecutivo As Integer)
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            .Fecha = _Fecha
            .TipoAccion = _TipoAccion
            .ProblemaReal = _ProblemaReal
            .TipoCausa = _TipoCausa
            .ExplicacionCausa = _ExplicacionCausa
            .Correccion = _Correccion
            .AccionCorrectivaPreventiva = _AccionCorrectivaPreventiva
            .Empleado = _Empleado
            .FechaEjecucion = _FechaEjecucion
            .Observacion = _Observacion
            .Eficaz = _Eficaz

            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Deletion takes two steps: MarkAsDeleted flags the loaded row and Save issues the delete. The
    ''' object's own fields are left untouched.
    ''' </summary>
    Public Sub Eliminar(ByVal Consecutivo As Integer)
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Existence is judged by RowCount after the key lookup: one or more loaded rows gives True,
    ''' and none gives False.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Consecutivo As Integer) As Boolean
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Function ListarTodos() As DataTable
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            ' No Where filter is set, so the query loads the whole table ordered by Consecutivo.
            .Query.AddOrderBy(AccionesPreventivasCorrectivasDAL.ColumnNames.Consecutivo)
            .Query.Load()
            ' ToTable copies the view's rows into a new DataTable, so the result does not depend
            ' on the DAL instance that goes out of scope here.
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Takes no argument and filters on this instance's Consecutivo property, so callers set it or
    ''' call Cargar first. An unset property is 0.
    ''' </summary>
    Public Function ListarPorCodigo() As DataTable
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            ' The key becomes a LIKE pattern, for example 12 gives %12%, which also matches 112,
            ' 120 or 512, not just 12.
            .Where.Consecutivo.Value = String.Format("%{0}%", Consecutivo)
            .Where.Consecutivo.Operator = WhereParameter.Operand.Like
            .Query.AddOrderBy(AccionesPreventivasCorrectivasDAL.ColumnNames.Consecutivo)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    ''' <summary>
    ''' Reads the row for the given key and copies every column, Consecutivo included, into the
    ''' private fields so the properties show the stored record. Nothing is written back.
    ''' </summary>
    Public Sub Cargar(ByVal Consecutivo As Integer)
        Dim c As New AccionesPreventivasCorrectivasDAL
        With c
            .LoadByPrimaryKey(Consecutivo)
            Me._Consecutivo = .Consecutivo
            Me._Fecha = .Fecha
            Me._TipoAccion = .TipoAccion
            Me._ProblemaReal = .ProblemaReal
            Me._TipoCausa = .TipoCausa
            Me._ExplicacionCausa = .ExplicacionCausa
            Me._Correccion = .Correccion
            Me._AccionCorrectivaPreventiva = .AccionCorrectivaPreventiva
            Me._Empleado = .Empleado
            Me._FechaEjecucion = .FechaEjecucion
            Me._Observacion = .Observacion
            Me._Eficaz = .Eficaz
        End With
    End Sub

End Class
