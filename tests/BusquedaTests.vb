''' <summary>
''' The chip lookup against the registry stand-in, reached as through http_proxy.
''' </summary>
Public Class BusquedaTests
    Inherits Prueba

    ''' <summary>
    ''' Runs the lookup for the chip, checks that the last NotificadorResultados in
    ''' Application.OpenForms is shown, and returns its title and text.
    ''' </summary>
    Private Function Resultado(ByVal f As Form1, ByVal chip As String) As String
        f.LeerPaginaWeb(chip)
        Dim popup As NotificadorResultados = Application.OpenForms.OfType(Of NotificadorResultados).Last
        Assert.True(popup.Visible)
        Return Texto(popup)
    End Function

    <Fact>
    Public Sub LaBusquedaMuestraLaRespuestaDelRegistro()
        ' Port 0 makes the system pick a free port. The listener is stopped at once so that
        ' RegistroChips can take that port.
        Dim escucha As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        escucha.Start()
        Dim puerto As Integer = CType(escucha.LocalEndpoint, Net.IPEndPoint).Port
        escucha.Stop()
        Dim registro As New RegistroChips
        registro.Start(puerto)
        Dim proxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' WebClient requests now go to RegistroChips as a proxy, which gets the absolute URL and
        ' answers whatever host the lookup names.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & puerto)
        Try
            Dim f As Form1 = NuevoForm1()
            Assert.StartsWith("985112000123456" & vbLf & "Toby, dog", Resultado(f, "985112000123456"))
            ' A 23-digit code is looked up by its last 15 digits, 999002013082003, which also
            ' become the popup's title.
            Assert.StartsWith("999002013082003" & vbLf & "Rayo, horse", Resultado(f, "96400000999002013082003"))
            ' A chip that is missing from chips.txt gets the registry's own answer, whole, as the
            ' popup's text.
            Assert.Equal("111112222233333" & vbLf & "Chip 111112222233333 is not in the registry", Resultado(f, "111112222233333"))
            ' With the server closed, the next lookup is expected to open no results popup and
            ' exactly one message box.
            registro.Stop()
            Dim mensajes As New List(Of String)
            Dim reloj As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler reloj.Tick, Sub()
                                       ' Each message box is found by its type's name, and its
                                       ' text is read from a private field. The box is then closed
                                       ' so that the lookup's call returns.
                                       For Each caja In Application.OpenForms.Cast(Of Form).Where(Function(v) v.GetType.Name = "MessageBoxForm").ToList
                                           mensajes.Add(CStr(caja.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(caja)))
                                           caja.Close()
                                       Next
                                   End Sub
            Dim abiertos As Integer = Application.OpenForms.OfType(Of NotificadorResultados).Count
            f.LeerPaginaWeb("985112000123456")
            reloj.Dispose()
            Assert.Equal(abiertos, Application.OpenForms.OfType(Of NotificadorResultados).Count)
            Assert.Single(mensajes)
        Finally
            ' The default proxy is shared by the whole process, so it is restored even when an
            ' assertion fails.
            Net.WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub
End Class
