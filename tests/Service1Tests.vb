Imports System.Threading
Imports CapaNegocio.com.zensatro

Public Class Service1Tests

    Private Shared Sub Publicar(ByVal Servicio As Service1, ByVal Titulo As String, ByVal Categoria As String, ByVal Fecha As String)
        ' Only the title, the category and the date passed as Fecha vary between contests; every
        ' other field is fixed.
        Servicio.InsertContest("Acme", Titulo, "Concurso " & Titulo, "Bicicleta", "Bases", "CO", "CO", "2027-01-31", Fecha, "ana", "img.png", Categoria)
    End Sub

    Private Shared Function Titulos(ByVal Nodo As Xml.XmlNode) As String()
        ' local-name() matches Title elements whatever namespace the service's XML puts them in.
        Return Nodo.SelectNodes("//*[local-name()='Title']").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText).ToArray()
    End Function

    <Fact>
    Public Sub GuardaActualizaYListaConcursos()
        Dim Servicio As New Service1
        ' A random six-character prefix keeps this run's titles apart from contests already
        ' stored, so the search by prefix finds exactly the two inserted here.
        Dim Prefijo As String = Guid.NewGuid().ToString("N").Substring(0, 6)
        Publicar(Servicio, Prefijo & "-Fotos", "Arte", "2026-11-03")
        Publicar(Servicio, Prefijo & "-Cuentos", "Letras", "2026-12-15")

        Dim Encontrados As String() = Titulos(Servicio.GetContestSearch(Prefijo))
        Assert.Equal(2, Encontrados.Length)
        Dim Id As String = Servicio.GetContestSearch(Prefijo & "-Fotos").SelectSingleNode("//*[local-name()='Id']").InnerText
        Servicio.UpadateContest(CInt(Id), "Acme", Prefijo & "-Pinturas", "d", "p", "i", "CO", "CO", #1/31/2027#, #11/3/2026#, "img.png", "Arte")

        Assert.Equal({Prefijo & "-Pinturas"}, Titulos(Servicio.GetContest(Id)))
        Assert.Contains(Prefijo & "-Cuentos", Titulos(Servicio.GetContestByMonth("12", "Letras", 0)))
        ' Pinturas keeps the 11/3/2026 date passed to UpadateContest, so it is not among the
        ' contests for 12/15/2026.
        Assert.DoesNotContain(Prefijo & "-Pinturas", Titulos(Servicio.GetContestToday(#12/15/2026#, "", 0)))
        Assert.Contains(Prefijo & "-Pinturas", Titulos(Servicio.GetContestTop20("Arte", 0)))
        Assert.NotEmpty(Titulos(Servicio.GetAllContest()))
        Assert.NotEmpty(Titulos(Servicio.GetLastsContest()))
    End Sub

    <Fact>
    Public Sub LasLlamadasAsincronasAvisanConSuEvento()
        Dim Servicio As New Service1
        Dim Listo As New ManualResetEventSlim()
        Dim Resultado As Integer = -1
        AddHandler Servicio.LockSystemCompleted, Sub(s, e)
                                                      Resultado = e.Result
                                                      Listo.Set()
                                                  End Sub
        Servicio.LockSystemAsync("900123456")
        ' The completed event is raised on another thread; after ten seconds Wait gives up and
        ' returns False, which fails the test instead of hanging it.
        Assert.True(Listo.Wait(10000))
        Assert.Equal(1, Resultado)
        ' The synchronous call is expected to give 1 as well, even for "0".
        Assert.Equal(1, Servicio.LockSystem("0"))
    End Sub

End Class
