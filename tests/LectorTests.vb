''' <summary>
''' Checks how Form1 follows the reader in the USB device list. Revision 0100 opens the serial port
''' and shows Conectado, and unplugging it leaves no port and shows Desconectado. A port that won't
''' open is retried, and revision 0200 gives Incompatible.
''' </summary>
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
    Public Sub UnPuertoQueNoAbreSeReintentaHastaQueAbra()
        Enchufa("0100")
        ' With the pty link renamed, the listed port is missing until the timer puts it back after
        ' two seconds.
        IO.File.Move(Carpeta & "/puerto", Carpeta & "/ocupado")
        Using libera As New Threading.Timer(Sub() IO.File.Move(Carpeta & "/ocupado", Carpeta & "/puerto"), Nothing, 2000, -1)
            Dim f As Form1 = NuevoForm1()
            Assert.Null(Aviso("Conectado"))
            Bombea(3000)
            Assert.True(Puerto(f).IsOpen)
            Assert.NotNull(Aviso("Conectado"))
        End Using
    End Sub

    <Fact>
    Public Sub UnLectorDeOtraRevisionNoEsCompatible()
        Enchufa("0200")
        Dim f As Form1 = NuevoForm1()
        Assert.NotNull(Aviso("Incompatible"))
        Assert.Null(Puerto(f))
    End Sub
End Class
