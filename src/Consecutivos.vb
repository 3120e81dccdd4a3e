' Wraps one row of the TBLCONSECUTIVOS table, which keeps numbering series per document: a prefix,
' the current number as digit text in Inicial, a resolution, a date, a range and a print format.
' Callers fill the properties and call Insertar or Modificar, or copy a stored row into them with
' CargarConsecutivo. Each data method builds its own CapaDatos.TBLCONSECUTIVOS object, so no
' database state is kept between calls. The GetConsecutivo methods hand out the current number and
' save the next one inside a Transacciones transaction. The RetornarNumero and
' GetConsecutivoAnterior methods only compute neighbouring numbers and never save.
Imports System.Configuration


Public Class Consecutivos

    ''' <summary>
    ''' Key of the row; Insertar writes it, and the LoadByPrimaryKey calls in this class look rows
    ''' up by this value.
    ''' </summary>
    Private _Codigo As String
    Private _Documento As Integer
    Private _Descripcion As String
    Private _Prefijo As String
    ''' <summary>
    ''' Next number to issue, kept as digit text; its length sets the zero-padded width that every
    ''' number method formats to.
    ''' </summary>
    Private _Inicial As String
    Private _Resolucion As String
    Private _Fecha As Date
    Private _Desde As String
    Private _Hasta As String
    Private _Post As String
    Private _Bandera As String
    Private _FormatoImpresion As String

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property

    Public Property Documento() As Integer
        Get
            Return _Documento
        End Get
        Set(ByVal value As Integer)
            _Documento = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Public Property Prefijo() As String
        Get
            Return _Prefijo
        End Get
        Set(ByVal value As String)
            _Prefijo = value
        End Set
    End Property

    Public Property Inicial() As String
        Get
            Return _Inicial
        End Get
        Set(ByVal value As String)
            _Inicial = value
        End Set
    End Property

    Public Property Resolucion() As String
        Get
            Return _Resolucion
        End Get
        Set(ByVal value As String)
            _Resolucion = value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal value As Date)
            _Fecha = value
        End Set
    End Property

    Public Property Desde() As String
        Get
            Return _Desde
        End Get
        Set(ByVal value As String)
            _Desde = value
        End Set
    End Property

    Public Property Hasta() As String
        Get
            Return _Hasta
        End Get
        Set(ByVal value As String)
            _Hasta = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer over a String field, so each get and set converts between text and
    ''' number; the same holds for Bandera.
    ''' </summary>
    Public Property Post() As Integer
        Get
            Return _Post
        End Get
        Set(ByVal value As Integer)
            _Post = value
        End Set
    End Property

    Public Property Bandera() As Integer
        Get
            Return _Bandera
        End Get
        Set(ByVal value As Integer)
            _Bandera = value
        End Set
    End Property

    Public Property FormatoImpresion() As String
        Get
            Return _FormatoImpresion
        End Get
        Set(ByVal value As String)
            _FormatoImpresion = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new row, copies every field into it including the Codigo key, and saves; nothing here
    ''' checks whether the code already exists, which is what ValidarExistencia reports.
    ''' </summary>
    Public Sub Insertar()
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .AddNew()
            .Codigo = _Codigo
            .Documento = _Documento
            .Descripcion = _Descripcion
            .Prefijo = _Prefijo
            .Inicial = _Inicial
            .Resolucion = _Resolucion
            .Fecha = _Fecha
            .Desde = _Desde
            .Hasta = _Hasta
            .Post = _Post
            .Bandera = _Bandera
            .Formatoimpresion = FormatoImpresion
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Finds the row through the Codigo argument, not the _Codigo field, and overwrites every other
    ''' column with the current fields, so an existing row's code is never changed here.
    ''' </summary>
    Public Sub Modificar(ByVal Codigo As String)
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .LoadByPrimaryKey(Codigo)
            .Documento = _Documento
            .Descripcion = _Descripcion
            .Prefijo = _Prefijo
            .Inicial = _Inicial
            .Resolucion = _Resolucion
            .Fecha = _Fecha
            .Desde = _Desde
            .Hasta = _Hasta
            .Post = _Post
            .Bandera = _Bandera
            .Formatoimpresion = FormatoImpresion
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Loads the row by key, flags it as deleted, and saves, which carries the delete to the
    ''' database.
    ''' </summary>
    Public Sub Eliminar(ByVal Codigo As String)
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .LoadByPrimaryKey(Codigo)
            .MarkAsDeleted()
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' True when the key lookup loaded at least one row, false when the code is not stored.
    ''' </summary>
    Public Function ValidarExistencia(ByVal Codigo As String) As Boolean
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .LoadByPrimaryKey(Codigo)
            If .RowCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Loads every row sorted by Descripcion and returns a new table copied from the default view.
    ''' </summary>
    Public Function ListarTodos() As DataTable
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorCodigo(ByVal Codigo As String) As DataTable
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            ' Wrapping the text in % gives a contains match under SQL LIKE: "FV" becomes "%FV%".
            ' An empty argument matches every non-null code, and % or _ in the input act as
            ' wildcards.
            .Where.Codigo.Value = String.Format("%{0}%", Codigo)
            .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    Public Function ListarPorDocumento(ByVal Documento As Integer) As DataTable
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            ' Exact match on the document number, sorted by code; RetornarCantidad and
            ' RetornarUnicoDocumento use the same filter.
            .Where.Documento.Value = Documento
            .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable()
        End With
    End Function

    ''' <summary>
    ''' Returns how many series rows the document has, zero when none match.
    ''' </summary>
    Public Function RetornarCantidad(ByVal Documento As Integer) As Integer
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .Where.Documento.Value = Documento
            .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .RowCount
        End With
    End Function

    ''' <summary>
    ''' Returns the Codigo of the first loaded row, which under the ascending sort is the lowest
    ''' code for the document.
    ''' </summary>
    Public Function RetornarUnicoDocumento(ByVal Documento As Integer) As String
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .Where.Documento.Value = Documento
            .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Codigo, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .Codigo
        End With
    End Function

    Public Function ListarPorDescripcion(ByVal Nombre As String) As DataTable
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            ' Contains match on the description, built the same way as in ListarPorCodigo.
            .Where.Descripcion.Value = String.Format("%{0}%", Nombre)
            .Where.Descripcion.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            Return .DefaultView.ToTable
        End With
    End Function

    Public Function ListarPorLetra(ByVal Nombre As String) As DataTable
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            ' Only a trailing % here, so this is a starts-with match: "A" becomes "A%".
            .Where.Descripcion.Value = String.Format("{0}%", Nombre)
            .Where.Descripcion.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Like
            .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
            .Query.Load()
            ' DefaultView.Table hands back the loaded table itself, while the other list methods
            ' return a new copy made by ToTable.
            Return .DefaultView.Table
        End With
    End Function

    ''' <summary>
    ''' Fills all fields from the row whose code matches exactly, so the properties can be read or
    ''' edited and then passed to Modificar.
    ''' </summary>
    Public Sub CargarConsecutivo(ByVal Codigo As String)
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .Where.Codigo.Value = Codigo
            .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Codigo = .Codigo
            _Documento = .Documento
            _Descripcion = .Descripcion
            _Prefijo = .Prefijo
            _Inicial = .Inicial
            _Resolucion = .Resolucion
            _Fecha = .Fecha
            _Desde = .Desde
            _Hasta = .Hasta
            _Post = .Post
            _Bandera = .Bandera
            FormatoImpresion = .Formatoimpresion
        End With
    End Sub
    ''' <summary>
    ''' Same as CargarConsecutivo, but the row must match both the document and the code.
    ''' </summary>
    Public Sub CargarConsecutivoCompleto(ByVal Documento As Integer, ByVal Codigo As String)
        Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
        With Objeto
            .Where.Documento.Value = Documento
            .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Where.Codigo.Value = Codigo
            .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
            .Query.Load()
            _Codigo = .Codigo
            _Documento = .Documento
            _Descripcion = .Descripcion
            _Prefijo = .Prefijo
            _Inicial = .Inicial
            _Resolucion = .Resolucion
            _Fecha = .Fecha
            _Desde = .Desde
            _Hasta = .Hasta
            _Post = .Post
            _Bandera = .Bandera
            FormatoImpresion = .Formatoimpresion
        End With
    End Sub

    ''' <summary>
    ''' Same issuing steps as GetConsecutivo, but with no empty-result check and with the connection
    ''' string taken from the MiConnectionString entry of the application configuration before the
    ''' lock.
    ''' </summary>
    Public Function GetConsecutivoT(ByVal Documento As Integer) As String
        Dim Trans As New Transacciones
        Trans.Iniciar()
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .ConnectionString = ConfigurationManager.ConnectionStrings("MiConnectionString").ToString
                .BloquearDocumento(Documento)
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                ' CInt raises an error if Inicial is not numeric; the Catch then cancels the
                ' transaction and rethrows.
                Dim aux As Integer = CInt(.Inicial) + 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                .Save()
                Trans.Confirmar()
                Return consecutivo
            End With
        Catch ex As Exception
            Trans.Cancelar()
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Issues the next number for a document. In one transaction it loads the document's rows
    ''' sorted by Descripcion and returns the first row's Prefijo plus Inicial. It then saves that
    ''' row's Inicial advanced by one.
    ''' </summary>
    Public Function GetConsecutivo(ByVal Documento As Integer) As String
        Dim Trans As New Transacciones
        Trans.Iniciar()
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                ' The rows stay locked until Confirmar, so a caller at the same moment waits and
                ' then reads the number stored here.
                .BloquearDocumento(Documento)
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                ' An empty result ends in an explicit exception, and the Catch below turns it into
                ' a cancelled transaction.
                If .RowCount > 0 Then
                    ' Captured before Inicial changes, so the caller receives the stored number
                    ' and the row keeps the advanced one.
                    Dim consecutivo As String = .Prefijo + .Inicial
                    Dim aux As Integer = CInt(.Inicial) + 1
                    Dim Semilla As String = ""
                    Dim ch As Char = Convert.ToChar("0")
                    ' Semilla is empty, so PadRight yields one "0" per digit of Inicial. For
                    ' "0099" the pattern is "{0:0000}" and 100 formats as "0100", keeping the
                    ' width. Longer values are not cut, so "99" advances to "100".
                    Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                    .Inicial = String.Format(test, aux)
                    ' Saving before Confirmar puts the advanced number inside the transaction; if
                    ' anything throws first, Cancelar in the Catch discards it.
                    .Save()
                    Trans.Confirmar()
                    Return consecutivo
                Else
                    Throw New Exception("No existe Consecutivo para este documento")
                End If
            End With
        Catch ex As Exception
            ' Every failure in the block, including the missing-series exception, passes through
            ' here, so the transaction is cancelled before the exception reaches the caller.
            Trans.Cancelar()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Like GetConsecutivo, but the series is chosen by document and code together, so one of
    ''' several series of a document can be used; it has no empty-result check.
    ''' </summary>
    Public Function GetConsecutivoCompleto(ByVal Documento As Integer, ByVal Codigo As String) As String
        Dim Trans As New Transacciones
        Trans.Iniciar()
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .BloquearDocumento(Documento)
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.Codigo.Value = Codigo
                .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                Dim aux As Integer = CInt(.Inicial) + 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                .Save()
                Trans.Confirmar()
                Return consecutivo
            End With
        Catch ex As Exception
            Trans.Cancelar()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Computes the number just before the stored Inicial for the document and code: prefix "FV"
    ''' with "0100" gives "FV0099". There is no transaction and no Save, so setting .Inicial only
    ''' changes the in-memory row and the stored counter stays as it is.
    ''' </summary>
    Public Function GetConsecutivoAnterior(ByVal Documento As Integer, ByVal Codigo As String) As String
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.Codigo.Value = Codigo
                .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                Dim aux As Integer = CInt(.Inicial) - 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                Dim consecutivo_Devolver As String = .Prefijo + String.Format(test, aux)
                Return consecutivo_Devolver
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same as GetConsecutivoAnterior but filtered by document only, so when the document has
    ''' several rows the first one under the Descripcion sort supplies the prefix and number.
    ''' </summary>
    Public Function GetConsecutivoAnteriorUnico(ByVal Documento As Integer) As String
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                Dim aux As Integer = CInt(.Inicial) - 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                Dim consecutivo_Devolver As String = .Prefijo + String.Format(test, aux)
                Return consecutivo_Devolver
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Steps back from a number the caller supplies rather than the stored one. The prefix is
    ''' stripped, the rest is parsed and decreased, and the result is padded to the width of the
    ''' stored Inicial. Prefix "FV", Inicial "00120", Numero "FV00057": 57 becomes 56, formatted
    ''' "00056", returned "FV00056".
    ''' </summary>
    Public Function RetornarNumeroAnteriorUnico(ByVal Documento As Integer, ByVal Numero As String) As String
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                ' With no prefix the number is used as given; Replace removes every occurrence of
                ' the prefix text, not only a leading one.
                If Not String.IsNullOrEmpty(.Prefijo) Then
                    Numero = Numero.Replace(.Prefijo, "")
                End If

                ' CInt raises an error when what remains is not numeric, and the Catch passes it
                ' on unchanged.
                Dim aux As Integer = CInt(Numero) - 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                Dim aux2 = String.Format(test, aux)
                Dim consecutivo_Devolver As String = .Prefijo + aux2
                Return consecutivo_Devolver
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same calculation as RetornarNumeroAnteriorUnico, with the series chosen by document and
    ''' code; nothing is saved.
    ''' </summary>
    Public Function RetornarNumeroAnterior(ByVal Documento As Integer, ByVal Codigo As String, ByVal Numero As String) As String
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.Codigo.Value = Codigo
                .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                If Not String.IsNullOrEmpty(.Prefijo) Then
                    Numero = Numero.Replace(.Prefijo, "")
                End If

                Dim aux As Integer = CInt(Numero) - 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                Dim aux2 = String.Format(test, aux)
                Dim consecutivo_Devolver As String = .Prefijo + aux2
                Return consecutivo_Devolver
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the number after the given one within the series chosen by document and code. With
    ''' Inicial "00120", "FV00057" gives "FV00058". Nothing is saved, so the stored counter is not
    ''' used up.
    ''' </summary>
    Public Function RetornarNumeroSiguiente(ByVal Documento As Integer, ByVal Codigo As String, ByVal Numero As String) As String
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Where.Codigo.Value = Codigo
                .Where.Codigo.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                If Not String.IsNullOrEmpty(.Prefijo) Then
                    Numero = Numero.Replace(.Prefijo, "")
                End If

                Dim aux As Integer = CInt(Numero) + 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                Dim aux2 = String.Format(test, aux)
                Dim consecutivo_Devolver As String = .Prefijo + aux2
                Return consecutivo_Devolver
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Document-only form of RetornarNumeroSiguiente: when the document has several rows, the first
    ''' under the Descripcion sort sets the prefix and the padding width.
    ''' </summary>
    Public Function RetornarNumeroSiguienteUnico(ByVal Documento As Integer, ByVal Numero As String) As String
        Try
            Dim Objeto As New CapaDatos.TBLCONSECUTIVOS
            With Objeto
                .Where.Documento.Value = Documento
                .Where.Documento.Operator = MyGeneration.dOOdads.WhereParameter.Operand.Equal
                .Query.AddOrderBy(CapaDatos.TBLCONSECUTIVOS.ColumnNames.Descripcion, MyGeneration.dOOdads.WhereParameter.Dir.ASC)
                .Query.Load()
                Dim consecutivo As String = .Prefijo + .Inicial
                If Not String.IsNullOrEmpty(.Prefijo) Then
                    Numero = Numero.Replace(.Prefijo, "")
                End If
                Dim aux As Integer = CInt(Numero) + 1
                Dim Semilla As String = ""
                Dim ch As Char = Convert.ToChar("0")
                Dim test As String = "{0:" + Semilla.PadRight(.Inicial.Length, ch) + "}"
                .Inicial = String.Format(test, aux)
                Dim aux2 = String.Format(test, aux)
                Dim consecutivo_Devolver As String = .Prefijo + aux2
                Return consecutivo_Devolver
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
