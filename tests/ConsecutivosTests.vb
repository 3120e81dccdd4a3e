' Document numbering. Documents 401 to 404 belong to these tests alone.
<Collection("BaseDatos")>
Public Class ConsecutivosTests

    Private Shared Function Nuevo(ByVal Codigo As String, ByVal Documento As Integer, ByVal Descripcion As String, ByVal Prefijo As String, ByVal Inicial As String) As Consecutivos
        ' Every sequence gets the same resolution, range, flags and print format; the tests vary
        ' only code, document, description, prefix and the stored next number.
        Dim Consecutivo As New Consecutivos With {.Codigo = Codigo, .Documento = Documento, .Descripcion = Descripcion, .Prefijo = Prefijo,
            .Inicial = Inicial, .Resolucion = "DIAN 18760", .Fecha = #1/15/2024#, .Desde = "1", .Hasta = "5000", .Post = 0, .Bandera = 1, .FormatoImpresion = "Carta"}
        Consecutivo.Insertar()
        Return Consecutivo
    End Function

    Private Shared Function Inicial(ByVal Codigo As String) As String
        Dim Consecutivo As New Consecutivos
        Consecutivo.CargarConsecutivo(Codigo)
        ' Inicial holds, as stored, the number the next call will hand out.
        Return Consecutivo.Inicial
    End Function

    <Fact>
    Public Sub RegistraModificaBuscaYEliminaConsecutivos()
        Dim Consecutivo As Consecutivos = Nuevo("CS1", 401, "CS Facturas", "F", "0001")
        Nuevo("CS2", 401, "CS Facturas POS", "P", "0001")
        Consecutivo.Resolucion = "DIAN 18761"
        Consecutivo.Post = 1
        Consecutivo.Modificar("CS1")
        Dim Cargado As New Consecutivos
        ' Loading by document and code shows the new resolution and Post, while the untouched
        ' Bandera, date and format are kept.
        Cargado.CargarConsecutivoCompleto(401, "CS1")
        Assert.Equal("DIAN 18761", Cargado.Resolucion)
        Assert.Equal(1, Cargado.Post)
        Assert.Equal(1, Cargado.Bandera)
        Assert.Equal(#1/15/2024#, Cargado.Fecha)
        Assert.Equal("Carta", Cargado.FormatoImpresion)

        ' Document 401 has two sequences and 409 has none; the single-document lookup picks CS1,
        ' whose description sorts first.
        Assert.Equal(2, Consecutivo.RetornarCantidad(401))
        Assert.Equal(0, Consecutivo.RetornarCantidad(409))
        Assert.Equal("CS1", Consecutivo.RetornarUnicoDocumento(401))
        Assert.Equal(2, Consecutivo.ListarPorDocumento(401).Rows.Count)
        ' Description search matches inside the text: 'Facturas P' fits only CS2.
        Assert.Equal("CS2", Consecutivo.ListarPorDescripcion("Facturas P").Rows(0)("Codigo"))
        Assert.Equal(2, Consecutivo.ListarPorLetra("CS F").Rows.Count)
        Consecutivo.Eliminar("CS1")
        Consecutivo.Eliminar("CS2")
        Assert.False(Consecutivo.ValidarExistencia("CS1"))
        Assert.Equal(0, Consecutivo.ListarPorCodigo("CS").Rows.Count)
    End Sub

    ''' <summary>
    ''' Each call hands out the stored number with its prefix and stores the next one, padded to the
    ''' stored width; a document picks its first sequence by description unless a code is given.
    ''' </summary>
    <Fact>
    Public Sub EntregaElNumeroYGuardaElSiguienteConSusCeros()
        ' CS3 and CS4 share document 402; 'CS A' sorts before 'CS B', so calls without a code use
        ' CS3.
        Nuevo("CS3", 402, "CS A remisiones", "R", "0042")
        Nuevo("CS4", 402, "CS B remisiones", "RB", "000099")
        Nuevo("CS5", 403, "CS notas", Nothing, "99")
        Dim Consecutivo As New Consecutivos
        Try
            ' Trace: the stored 0042 is returned with prefix R and 0043 is stored. The next two
            ' calls, GetConsecutivoT included, give R0043 and R0044 and leave 0045 stored.
            Assert.Equal("R0042", Consecutivo.GetConsecutivo(402))
            Assert.Equal("R0043", Consecutivo.GetConsecutivo(402))
            Assert.Equal("R0044", Consecutivo.GetConsecutivoT(402))
            Assert.Equal("0045", Inicial("CS3"))
            ' With a code, the named sequence is used: RB000099 is returned and 000100 is stored,
            ' keeping six digits.
            Assert.Equal("RB000099", Consecutivo.GetConsecutivoCompleto(402, "CS4"))
            Assert.Equal("000100", Inicial("CS4"))
            ' A number that outgrows the width widens it.
            Assert.Equal("99", Consecutivo.GetConsecutivo(403))
            Assert.Equal("100", Consecutivo.GetConsecutivo(403))
            Assert.Equal("101", Inicial("CS5"))
            ' Assert.Throws requires exactly Exception, not a subclass, with this message.
            Dim Ausente As Exception = Assert.Throws(Of Exception)(Function() Consecutivo.GetConsecutivo(409))
            Assert.Equal("No existe Consecutivo para este documento", Ausente.Message)
        Finally
            For Each Codigo As String In {"CS3", "CS4", "CS5"}
                Consecutivo.Eliminar(Codigo)
            Next
        End Try
    End Sub

    ''' <summary>Two users taking numbers of one document at the same moment never get the same one.</summary>
    <Fact>
    Public Sub DosUsuariosALaVezRecibenNumerosDistintos()
        Nuevo("CS8", 404, "CS cajas", "C", "100")
        Try
            ' Each user takes 10 numbers through its own Consecutivos instance, and both run on
            ' the thread pool at the same time.
            Dim Usuario As Func(Of String()) = Function() Enumerable.Range(1, 10).Select(Function(Vez) New Consecutivos().GetConsecutivo(404)).ToArray()
            Dim Usuarios() As Threading.Tasks.Task(Of String()) = {Threading.Tasks.Task.Run(Usuario), Threading.Tasks.Task.Run(Usuario)}
            ' Twenty distinct numbers and a stored 100 + 20 = 120 show that no number was handed
            ' out twice or skipped.
            Assert.Equal(20, Usuarios.SelectMany(Function(Tarea) Tarea.Result).Distinct().Count())
            Assert.Equal("120", Inicial("CS8"))
        Finally
            Call New Consecutivos().Eliminar("CS8")
        End Try
    End Sub

    ''' <summary>The previous and next numbers are only previews: the stored number stays.</summary>
    <Fact>
    Public Sub LosNumerosAnteriorYSiguienteNoMuevenElConsecutivo()
        Nuevo("CS6", 402, "CS A pedidos", "P", "0042")
        Nuevo("CS7", 402, "CS B pedidos", Nothing, "000100")
        Dim Consecutivo As New Consecutivos
        Try
            ' Previews subtract or add 1 without storing: 0042 - 1 gives P0041, and CS7's 000100 -
            ' 1 gives 000099 with no prefix.
            Assert.Equal("P0041", Consecutivo.GetConsecutivoAnteriorUnico(402))
            Assert.Equal("000099", Consecutivo.GetConsecutivoAnterior(402, "CS7"))
            ' The number given loses its prefix and is padded to the stored width.
            Assert.Equal("P0011", Consecutivo.RetornarNumeroAnteriorUnico(402, "P12"))
            Assert.Equal("P0100", Consecutivo.RetornarNumeroSiguienteUnico(402, "P0099"))
            ' With a code, the width comes from CS7, so 12 - 1 and 12 + 1 are padded to six
            ' digits.
            Assert.Equal("000011", Consecutivo.RetornarNumeroAnterior(402, "CS7", "12"))
            Assert.Equal("000013", Consecutivo.RetornarNumeroSiguiente(402, "CS7", "12"))
            Assert.Equal("0042", Inicial("CS6"))
            Assert.Equal("000100", Inicial("CS7"))
        Finally
            Consecutivo.Eliminar("CS6")
            Consecutivo.Eliminar("CS7")
        End Try
    End Sub

End Class
