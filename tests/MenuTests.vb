''' <summary>
''' Checks the menu. The language items change Form1's texts and later notices, and the choice is
''' kept for the next Form1. About shows the name and version, and the chip entry takes only digits
''' and searches on Enter.
''' </summary>
Public Class MenuTests
    Inherits Prueba

    <Fact>
    Public Sub ElMenuDeIdiomasCambiaTextosYAvisosYSeGuarda()
        Dim f As Form1 = NuevoForm1()
        f.DeutschToolStripMenuItem.PerformClick()
        Assert.Equal("Beenden", f.TSalir.Text)
        Assert.Equal("Sprache", f.IdiomaLanguageToolStripMenuItem.Text)
        f.FrançaisToolStripMenuItem.PerformClick()
        Assert.Equal("Quitter", f.TSalir.Text)
        Enchufa("0100")
        Bombea(1000)
        ' A notice shown after the change is in French too. Its text is empty, so Texto ends with
        ' the line break.
        Assert.Equal("Lecteur connecté" & vbLf, Texto(Aviso("Conectado")))
        f.CambioIdioma("pt-PT")
        Assert.Equal("Sair", f.TSalir.Text)
        f.EnglishToolStripMenuItem.PerformClick()
        ' A new Form1 shows the language chosen last, so the choice is saved.
        Assert.Equal("Exit", NuevoForm1().TSalir.Text)
        f.EspañolToolStripMenuItem.PerformClick()
        Assert.Equal("Salir", NuevoForm1().TSalir.Text)
    End Sub

    <Fact>
    Public Sub AcercaDeMuestraNombreYVersion()
        Dim f As Form1 = NuevoForm1()
        f.AcercaDeMenuItem.PerformClick()
        Dim acerca As AcercaDe = Application.OpenForms.OfType(Of AcercaDe).Single
        Assert.True(acerca.Visible)
        Assert.StartsWith("Datatransfer 2.0" & vbLf, Texto(acerca))
    End Sub

    <Fact>
    Public Sub LaEntradaDeChipSoloAdmiteDigitosYEnterBusca()
        Dim entrada As New ToolStripEntry("Chip")
        Dim busquedas As Integer = 0
        AddHandler entrada.InicioDeBusqueda, Sub() busquedas += 1
        Dim panel As ControlPanel = entrada.ControlPanelControl
        Dim aplicacion As New Form
        aplicacion.Controls.Add(panel)
        aplicacion.Show()
        aplicacion.Activate()
        panel.txt.Focus()
        Bombea(300)
        ' Traced: 1 and 2 are taken, a and - are refused, and 4 is taken, giving 124. The
        ' backspace leaves 12, and 3 makes it 123. No search starts while typing.
        SendKeys.Send("12a-4{BACKSPACE}3")
        Bombea(300)
        Assert.Equal("123", panel.txt.Text)
        Assert.Equal(0, busquedas)
        SendKeys.Send("{ENTER}")
        Bombea(300)
        Assert.Equal(1, busquedas)
        ' The waiting image shows and hides on demand.
        panel.MostrarGifEspera()
        Assert.True(panel.img.Visible)
        panel.OcultarGifEspera()
        Assert.False(panel.img.Visible)
    End Sub
End Class
