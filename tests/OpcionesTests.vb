''' <summary>
''' Checks the options. Each menu option toggles, is written under [General] in settings.ini and is
''' read back by a new Form1. Start with Windows adds and removes the Run value. INIRead and
''' INIWrite keep their section and case rules.
''' </summary>
Public Class OpcionesTests
    Inherits Prueba

    <Fact>
    Public Sub CadaOpcionCambiaSeGuardaYSeRestaura()
        IO.File.WriteAllText(Ini, "[Opciones]" & vbLf & "v23d=v" & vbLf)
        Dim f As Form1 = NuevoForm1()
        For Each opcion In {f.TS23, f.TSNotificacion_chip, f.EnviarDatosMenuItem}
            Dim antes As Boolean = opcion.Checked
            opcion.PerformClick()
            Assert.NotEqual(antes, opcion.Checked)
        Next
        ' From their defaults, the 23-digit option and the chip notice end on, and data sending
        ' ends off.
        Assert.Equal("true", INIRead(Ini, "General", "23_digitos", "-"))
        Assert.Equal("true", INIRead(Ini, "General", "notificacion_leido", "-"))
        Assert.Equal("false", INIRead(Ini, "General", "enviar_datos", "-"))
        ' Turning TS23 back off is saved too, while the notice option stays on for the next Form1.
        f.TS23.PerformClick()
        Dim g As Form1 = NuevoForm1()
        Assert.False(g.TS23.Checked)
        Assert.True(g.TSNotificacion_chip.Checked)
    End Sub

    <Fact>
    Public Sub InicioConWindowsPoneYQuitaElValorRun()
        Dim f As Form1 = NuevoForm1()
        ' CreateSubKey opens the Run key even when it is missing, and GetValue gives Nothing once
        ' the value is gone.
        Dim valor = Function() Microsoft.Win32.Registry.CurrentUser.CreateSubKey(inicio_windows.ClaveRun).GetValue("Datatransfer2")
        f.TInicioAutomatico.PerformClick()
        Assert.True(f.TInicioAutomatico.Checked)
        Assert.Contains("Datatransfer2.exe", CStr(valor()))
        ' A new Form1 shows the item checked again, from the saved setting or the Run value.
        Assert.True(NuevoForm1().TInicioAutomatico.Checked)
        f.TInicioAutomatico.PerformClick()
        Assert.Null(valor())
        Assert.Equal("false", INIRead(Ini, "General", "inicio_automatico", "-"))
    End Sub

    <Fact>
    Public Sub ReglasDeINIReadYINIWrite()
        Assert.Equal("x", INIRead(Ini, "General", "Cultura", "x"))
        INIWrite(Ini, "General", "Cultura", "fr-FR")
        INIWrite(Ini, "Opciones", "v23d", "V")
        INIWrite(Ini, "General", "enviar_datos", "true")
        ' Sections and keys match regardless of case. Traced: enviar_datos went after Cultura, the
        ' section's last key, before [Opciones]. Here the Cultura line is rewritten with the key
        ' as given, CULTURA.
        INIWrite(Ini, "general", "CULTURA", "de-DE")
        Assert.Equal({"[General]", "CULTURA=de-DE", "enviar_datos=true", "[Opciones]", "v23d=V"}, IO.File.ReadAllLines(Ini))
        Assert.Equal("de-DE", INIRead(Ini, "General", "Cultura", "x"))
        ' v23d lives under [Opciones], so under [General] the default comes back.
        Assert.Equal("x", INIRead(Ini, "General", "v23d", "x"))
        Assert.Equal("x", INIRead(Ini, "Otra", "Cultura", "x"))
    End Sub
End Class
