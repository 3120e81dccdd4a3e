<Collection("BaseDatos")>
Public Class TransaccionesTests

    Private Shared Sub Registrar(ByVal Codigo As String)
        Call New Bancos With {.Codigo = Codigo, .Nombre = "Banco " & Codigo, .NumeroCuenta = "1", .CuentaContable = "1110"}.Insertar()
    End Sub

    <Fact>
    Public Sub ConfirmarGuardaLasFilasYCancelarLasDescarta()
        Dim Transaccion As New Transacciones
        Transaccion.Iniciar()
        Registrar("T1")
        Registrar("T2")
        Transaccion.Confirmar()

        Transaccion.Iniciar()
        Registrar("T3")
        Call New Bancos().Eliminar("T1")
        Transaccion.Cancelar()

        Dim Banco As New Bancos
        Assert.True(Banco.ValidarExistencia("T1"))
        Assert.True(Banco.ValidarExistencia("T2"))
        Assert.False(Banco.ValidarExistencia("T3"))
        Banco.Eliminar("T1")
        Banco.Eliminar("T2")
    End Sub

End Class
