' Stand-in for the zensatro.com SOAP service that src/com/zensatro/Service1 calls, which this machine
' can't reach: a small HTTP server answering its SOAP 1.1 requests. It is a licence server, so
' LockSystem always answers 1 (locked), whatever the Nit. Its contest operations keep in memory what
' InsertContest and UpadateContest send, and the listings answer from those contests as XML.

Imports System.Configuration
Imports System.Globalization

Module Servicio

    ReadOnly Ns As XNamespace = "http://zensatro.com/"
    ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ReadOnly Campos As String() = {"Sponsor", "Title", "Description", "Prize", "Information", "ValidIn", "Country", "FinalDate", "UploadedDate", "UploadedBy", "Image", "Category"}
    ReadOnly Concursos As New List(Of Dictionary(Of String, String))

    Sub Main()
        Dim Oyente As New HttpListener()
        Oyente.Prefixes.Add("http://" & ConfigurationManager.AppSettings("Address") & ":" & ConfigurationManager.AppSettings("Port") & "/")
        Oyente.Start()
        Console.WriteLine("zensatro stand-in listening on " & Oyente.Prefixes.First())
        Do
            Dim Contexto As HttpListenerContext = Oyente.GetContext()
            Try
                Responder(Contexto)
            Catch Ex As Exception
                Console.Error.WriteLine(Ex.Message)
            End Try
        Loop
    End Sub

    Private Sub Responder(ByVal Contexto As HttpListenerContext)
        Dim Peticion As XElement = XDocument.Load(Contexto.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
        Dim Operacion As String = Peticion.Name.LocalName
        Dim Valor As Func(Of String, String) = Function(Nombre) CStr(Peticion.Element(Ns + Nombre))
        Dim Resultado As Object = Nothing
        Dim Estado As Integer = 200
        SyncLock Concursos
            Select Case Operacion
                Case "LockSystem"
                    Resultado = 1
                Case "InsertContest"
                    Dim Concurso As Dictionary(Of String, String) = Campos.ToDictionary(Function(c) c, Function(c) Valor(c))
                    Concurso("Id") = CStr(Concursos.Count + 1)
                    Concursos.Add(Concurso)
                Case "UpadateContest"
                    Dim Concurso As Dictionary(Of String, String) = Concursos.FirstOrDefault(Function(c) c("Id") = Valor("Id"))
                    If Concurso IsNot Nothing Then
                        For Each Campo As String In Campos.Where(Function(c) c <> "UploadedBy")
                            Concurso(Campo) = Valor(Campo)
                        Next
                    End If
                Case "GetAllContest"
                    Resultado = Lista(Concursos)
                Case "GetLastsContest"
                    Resultado = Lista(Recientes(Concursos).Take(10))
                Case "GetContest"
                    Resultado = Lista(Concursos.Where(Function(c) c("Id") = Valor("Id")))
                Case "GetContestSearch"
                    Dim Texto As String = Valor("Search")
                    Resultado = Lista(Concursos.Where(Function(c) {"Title", "Description", "Sponsor"}.Any(Function(k) If(c(k), "").IndexOf(Texto, StringComparison.OrdinalIgnoreCase) >= 0)))
                Case "GetContestTop20"
                    Resultado = Lista(Recientes(Filtrar(Valor("Codigo"), Valor("Opcion"))).Take(20))
                Case "GetContestToday"
                    Dim Dia As Date = Date.Parse(Valor("Fecha"), CultureInfo.InvariantCulture).Date
                    Resultado = Lista(Filtrar(Valor("Codigo"), Valor("Opcion")).Where(Function(c) Fecha(c("UploadedDate")).Date = Dia))
                Case "GetContestByMonth"
                    Dim Mes As String = Valor("Mes")
                    Resultado = Lista(Filtrar(Valor("Codigo"), Valor("Opcion")).Where(Function(c) Fecha(c("UploadedDate")).ToString("yyyyMM").EndsWith(Mes.PadLeft(2, "0"c))))
                Case Else
                    Estado = 500
            End Select
        End SyncLock
        Dim Cuerpo As XElement
        If Estado = 500 Then
            Cuerpo = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Client"), New XElement("faultstring", "Unknown operation " & Operacion))
        Else
            Cuerpo = New XElement(Ns + (Operacion & "Response"))
            If Resultado IsNot Nothing Then Cuerpo.Add(New XElement(Ns + (Operacion & "Result"), Resultado))
        End If
        Dim Bytes As Byte() = Text.Encoding.UTF8.GetBytes(New XDocument(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", Cuerpo))).ToString())
        Contexto.Response.StatusCode = Estado
        Contexto.Response.ContentType = "text/xml; charset=utf-8"
        Contexto.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        Contexto.Response.Close()
    End Sub

    ''' <summary>Opcion 0 keeps the contests of category Codigo, 1 those of country Codigo; an empty Codigo keeps all.</summary>
    Private Function Filtrar(ByVal Codigo As String, ByVal Opcion As String) As IEnumerable(Of Dictionary(Of String, String))
        Dim Campo As String = If(Opcion = "1", "Country", "Category")
        Return Concursos.Where(Function(c) String.IsNullOrEmpty(Codigo) OrElse String.Equals(c(Campo), Codigo, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function Recientes(ByVal Lista As IEnumerable(Of Dictionary(Of String, String))) As IEnumerable(Of Dictionary(Of String, String))
        Return Lista.OrderByDescending(Function(c) Fecha(c("UploadedDate"))).ThenByDescending(Function(c) CInt(c("Id")))
    End Function

    Private Function Fecha(ByVal Texto As String) As Date
        Dim Valor As Date
        Date.TryParse(Texto, CultureInfo.InvariantCulture, DateTimeStyles.None, Valor)
        Return Valor
    End Function

    Private Function Lista(ByVal Elegidos As IEnumerable(Of Dictionary(Of String, String))) As XElement
        Return New XElement(Ns + "Contests", Elegidos.Select(Function(c) New XElement(Ns + "Contest", c.Select(Function(p) New XElement(Ns + p.Key, p.Value)))))
    End Function

End Module
