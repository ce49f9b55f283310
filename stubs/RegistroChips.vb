''' <summary>
''' Stand-in for the chip registry's web server, which can't be reached here. It answers
''' GET /resultgadget.aspx?chip=...&amp;idioma=..., also in the absolute form that a proxy receives,
''' from the registry file chips.txt beside it: a chip a line, its code, a space and what the
''' registry holds for it. Run alone, it listens on the port that its first argument gives (8080).
''' </summary>
Public Class RegistroChips
    Private escucha As New Net.HttpListener
    Private registro As New Dictionary(Of String, String)

    Public Shared Sub Main(ByVal args() As String)
        Dim puerto As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Call New RegistroChips().Start(puerto)
        Console.WriteLine("Chip registry stand-in on port " & puerto)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub Start(ByVal puerto As Integer)
        For Each linea As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "chips.txt"))
            Dim espacio As Integer = linea.IndexOf(" ")
            If espacio > 0 Then registro(linea.Substring(0, espacio)) = linea.Substring(espacio + 1).Trim
        Next
        escucha.Prefixes.Add("http://*:" & puerto & "/")
        escucha.Start()
        escucha.BeginGetContext(AddressOf Atiende, Nothing)
    End Sub

    Public Sub [Stop]()
        escucha.Close()
    End Sub

    Private Sub Atiende(ByVal resultado As IAsyncResult)
        Dim contexto As Net.HttpListenerContext
        Try
            contexto = escucha.EndGetContext(resultado)
        Catch ex As Exception
            Return ' stopped
        End Try
        escucha.BeginGetContext(AddressOf Atiende, Nothing)
        Dim chip As String = contexto.Request.QueryString("chip")
        Dim texto As String = Nothing
        If Not contexto.Request.Url.AbsolutePath.Equals("/resultgadget.aspx", StringComparison.OrdinalIgnoreCase) Then
            contexto.Response.StatusCode = 404
            texto = "Not found"
        ElseIf chip Is Nothing OrElse Not registro.TryGetValue(chip, texto) Then
            texto = "Chip " & chip & " is not in the registry"
        End If
        Dim datos() As Byte = Text.Encoding.UTF8.GetBytes(texto)
        contexto.Response.ContentType = "text/plain; charset=utf-8"
        ' A set length, not chunks: Mono's WebClient misreads chunks that come through a proxy.
        contexto.Response.ContentLength64 = datos.Length
        contexto.Response.OutputStream.Write(datos, 0, datos.Length)
        contexto.Response.Close()
    End Sub
End Class
