''' <summary>
''' Checks how Form1 starts from settings.ini. With Cultura=en-US, 23_digitos=true and v23d=V, it
''' starts hidden, with its tray icon shown, a ToolStripLogo as the menu's first item, English texts
''' and TS23 available and checked. With no file, the texts are Spanish and TS23 is neither
''' available nor checked.
''' </summary>
Public Class ArranqueTests
    Inherits Prueba

    <Fact>
    Public Sub ConIniEnInglesArrancaOcultoEnLaBandejaCon23Digitos()
        IO.File.WriteAllText(Ini, "[General]" & vbLf & "Cultura=en-US" & vbLf & "23_digitos=true" & vbLf & "[Opciones]" & vbLf & "v23d=V" & vbLf)
        Dim f As Form1 = NuevoForm1()
        Assert.False(f.Visible)
        Assert.True(f.NotifyIcon2.Visible)
        Assert.IsType(Of ToolStripLogo)(f.Menu1.Items(0))
        Assert.Equal("Show 23 digits", f.TS23.Text)
        Assert.Equal("Exit", f.TSalir.Text)
        Assert.True(f.TS23.Available And f.TS23.Checked)
    End Sub

    <Fact>
    Public Sub SinIniEnEspañolSin23Digitos()
        Dim f As Form1 = NuevoForm1()
        Assert.Equal("Salir", f.TSalir.Text)
        Assert.Equal("Mostrar 23 dígitos", f.TS23.Text)
        Assert.False(f.TS23.Available Or f.TS23.Checked)
    End Sub
End Class
