Public Class LectorTests
    Inherits Prueba

    <Fact>
    Public Sub EnchufarYDesenchufarUnLectorCompatible()
        Dim f As Form1 = NuevoForm1()
        Enchufa("0100")
        Bombea(1000)
        Assert.True(Puerto(f).IsOpen)
        Assert.NotNull(Aviso("Conectado"))
        Desenchufa()
        Bombea(1000)
        Assert.Null(Puerto(f))
        Assert.NotNull(Aviso("Desconectado"))
    End Sub

    <Fact>
    Public Sub UnLectorDeOtraRevisionNoEsCompatible()
        Enchufa("0200")
        Dim f As Form1 = NuevoForm1()
        Assert.NotNull(Aviso("Incompatible"))
        Assert.Null(Puerto(f))
    End Sub
End Class
