' Holds one quotation detail line in private fields and copies it to and from
' TBLDETALLESCOTIZACIONES through a dOOdads entity that each method creates anew. CargarDetalle
' fills the fields from a stored row, and InsertarDetalle and Modificar write them back, so the
' fields are the state carried between loading and saving. Deletions are queued by Id and carried
' out together by Eliminar, which only removes rows and adjusts no stock records. CargarDetalles
' lists all lines of one quotation number as a table.
Imports CapaDatos
Imports MyGeneration.dOOdads


Public Class DetallesCotizaciones

	''' <summary>
	''' Backing fields for the properties below. Only some of them are mapped to table columns by
	''' the load, insert and update methods.
	''' </summary>
	Private _Id As Integer
	Private _Numero As String
	Private _Referencia As String
	Private _Descripcion As String
	Private _Valor As Decimal
	Private _Cantidad As Decimal
	Private _Descuento As Decimal
	Private _TarifaIva As Decimal
    Private _NumeroRemision As String
    Private _Ensamblado As Integer
    Private _Anulado As Integer
    Private _POTKVA As Decimal
    Private _Ccostos As String
    Private _UnidadMedida As String
    Private _VOLTPR As String
    Private _VOLTSEC As Decimal
    Private _FASES As Decimal
    Private _HZ As String

    Private _TIPO As String

    ''' <summary>
    ''' Ids waiting for deletion. Add is called without a key, so the same Id can appear more than
    ''' once.
    ''' </summary>
    Private _DetallesEliminados As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Exposes the live collection, so changes made through it affect what Eliminar removes.
    ''' </summary>
    ReadOnly Property DetallesEliminados() As Microsoft.VisualBasic.Collection
        Get
            Return _DetallesEliminados
        End Get
    End Property

    ''' <summary>
    ''' Queues the Id only. The database is untouched until Eliminar runs.
    ''' </summary>
    Public Sub AgregarDetalleEliminar(ByVal Id As Integer)
        _DetallesEliminados.Add(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

	Public Property Numero() As string 
		Get
			Return _Numero
		End Get
		Set(ByVal Value As string)
			_Numero = Value
		End Set
	End Property

	Public Property Referencia() As string 
		Get
			Return _Referencia
		End Get
		Set(ByVal Value As string)
			_Referencia = Value
		End Set
	End Property

	Public Property Descripcion() As string 
		Get
			Return _Descripcion
		End Get
		Set(ByVal Value As string)
			_Descripcion = Value
		End Set
	End Property

	Public Property Valor() As Decimal 
		Get
			Return _Valor
		End Get
		Set(ByVal Value As Decimal)
			_Valor = Value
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

	Public Property Descuento() As Decimal 
		Get
			Return _Descuento
		End Get
		Set(ByVal Value As Decimal)
			_Descuento = Value
		End Set
	End Property

	Public Property TarifaIva() As Decimal 
		Get
			Return _TarifaIva
		End Get
		Set(ByVal Value As Decimal)
			_TarifaIva = Value
		End Set
	End Property

	Public Property Ensamblado() As Integer 
		Get
			Return _Ensamblado
		End Get
		Set(ByVal Value As Integer)
			_Ensamblado = Value
		End Set
	End Property


    Public Property Anulado() As Integer
        Get
            Return _Anulado
        End Get
        Set(ByVal Value As Integer)
            _Anulado = Value
        End Set
    End Property

    ''' <summary>
    ''' POTKVA, VOLTPR, VOLTSEC, FASES, HZ and TIPO are held in memory only: none of the insert,
    ''' load or update methods copies them to or from the table.
    ''' </summary>
    Public Property POTKVA() As Decimal
        Get
            Return _POTKVA
        End Get
        Set(ByVal Value As Decimal)
            _POTKVA = Value
        End Set
    End Property

    Public Property Ccostos() As String
        Get
            Return _Ccostos
        End Get
        Set(ByVal Value As String)
            _Ccostos = Value
        End Set
    End Property

    Public Property UnidadMedida() As String
        Get
            Return _UnidadMedida
        End Get
        Set(ByVal Value As String)
            _UnidadMedida = Value
        End Set
    End Property

    Public Property VOLTPR() As String
        Get
            Return _VOLTPR
        End Get
        Set(ByVal Value As String)
            _VOLTPR = Value
        End Set
    End Property

    Public Property VOLTSEC() As Decimal
        Get
            Return _VOLTSEC
        End Get
        Set(ByVal Value As Decimal)
            _VOLTSEC = Value
        End Set
    End Property

    Public Property FASES() As Decimal
        Get
            Return _FASES
        End Get
        Set(ByVal Value As Decimal)
            _FASES = Value
        End Set
    End Property

    Public Property HZ() As String
        Get
            Return _HZ
        End Get
        Set(ByVal Value As String)
            _HZ = Value
        End Set
    End Property

    Public Property TIPO() As String
        Get
            Return _TIPO
        End Get
        Set(ByVal Value As String)
            _TIPO = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates a new row on each call and returns nothing, so the caller cannot get the new key
    ''' from here. Id is not written.
    ''' </summary>
    Public Sub InsertarDetalle()

        Dim objDetallesCotizaciones As _cotiza2_2000 = New TBLDETALLESCOTIZACIONES
        With objDetallesCotizaciones
            .AddNew()
            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Ensamblado = _Ensamblado
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida
            .Save()

        End With
    End Sub
    ''' <summary>
    ''' Matches Numero exactly, joins Where parameters with "AND", sorts by id ascending, and
    ''' returns a new DataTable made by DefaultView.ToTable.
    ''' </summary>
    Public Function CargarDetalles(ByVal Numero As String) As System.Data.DataTable
        Dim detallesCotizaciones As _cotiza2_2000 = New TBLDETALLESCOTIZACIONES
        With detallesCotizaciones
            .Where.Numero.Value = Numero
            .Where.Numero.Operator = WhereParameter.Operand.Equal
            .Query.AddOrderBy("id", WhereParameter.Dir.ASC)
            .Query.Load("AND")
            Return .DefaultView.ToTable
        End With
    End Function
    ''' <summary>
    ''' Replaces this object's mapped fields with the row's values. The in-memory-only fields keep
    ''' their earlier contents.
    ''' </summary>
    Public Sub CargarDetalle(ByVal Id As Integer)
        Dim detallesCotizaciones As _cotiza2_2000 = New TBLDETALLESCOTIZACIONES
        With detallesCotizaciones
            .LoadByPrimaryKey(Id)
            _Id = .Id
            _Numero = .Numero
            _Referencia = .Referencia
            _Descripcion = .Descripcion
            _Valor = .Valor
            _Cantidad = .Cantidad
            _Descuento = .Descuento
            _TarifaIva = .Tarifaiva
            _Ensamblado = .Ensamblado
            _Anulado = .Anulado
            _Ccostos = .Ccostos
            _UnidadMedida = .UNIDADMEDIDA
        End With
    End Sub
    ''' <summary>
    ''' Targets the row given by the argument rather than the Id property, and writes every mapped
    ''' field. Unset fields therefore overwrite stored values with Nothing or zero; loading with
    ''' CargarDetalle first keeps the rest intact.
    ''' </summary>
    Public Sub Modificar(ByVal Id As Integer)
        Dim detallesCotizaciones As _cotiza2_2000 = New TBLDETALLESCOTIZACIONES
        With detallesCotizaciones
            .LoadByPrimaryKey(Id)

            .Numero = _Numero
            .Referencia = _Referencia
            .Descripcion = _Descripcion
            .Valor = _Valor
            .Cantidad = _Cantidad
            .Descuento = _Descuento
            .Tarifaiva = _TarifaIva
            .Ensamblado = _Ensamblado
            .Anulado = _Anulado
            .Ccostos = _Ccostos
            .UNIDADMEDIDA = _UnidadMedida

            .Save()

        End With
    End Sub
    Public Sub Eliminar()

        Dim numDetalle As string
        ' Each queued Integer is converted to String here and back to a key for LoadByPrimaryKey.
        For Each numDetalle In _DetallesEliminados
            Dim detallesCotizaciones As _cotiza2_2000 = New TBLDETALLESCOTIZACIONES
            With detallesCotizaciones
                ' The row must be loaded first because MarkAsDeleted acts on the loaded row. Save
                ' then sends the delete.
                .LoadByPrimaryKey(numDetalle)
                .MarkAsDeleted()
                .Save()
            End With
        Next
        ' There is no Try, so an exception from any delete leaves the method before this line. The
        ' whole queue then stays in place, including Ids already deleted.
        _DetallesEliminados.Clear()

	End Sub

End Class
