''' <summary>
''' GetTypes throws if any business-layer type fails to load.
''' </summary>
Public Class EnsambladoTests

    <Fact>
    Public Sub TodosLosTiposDeCapaNegocioCarganEnMono()
        Assert.NotEmpty(GetType(Bancos).Assembly.GetTypes())
    End Sub

End Class
