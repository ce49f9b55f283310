Imports System.Reflection

''' <summary>
''' Base of the tests: Form1 as the program makes it, settings.ini beside the program, the notices
''' that are up, and the reader (a socat pty pair named in the USB stand-in's device list).
''' Each test ends with no form open, no settings.ini and no reader.
''' </summary>
Public MustInherit Class Prueba
    Implements IDisposable

    Protected ReadOnly Ini As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "settings.ini")
    Protected ReadOnly Carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "lector" & Guid.NewGuid.ToString("N"))
    Private socat As Process

    Protected Sub New()
        IO.File.Delete(Ini)
        Environment.SetEnvironmentVariable("USBCLASS_DEVICES", IO.Path.Combine(Carpeta, "usb"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            f.Dispose()
        Next
        IO.File.Delete(Ini)
        If socat IsNot Nothing Then
            socat.Kill()
            IO.Directory.Delete(Carpeta, True)
        End If
        Environment.SetEnvironmentVariable("USBCLASS_DEVICES", Nothing)
    End Sub

    Protected Shared Sub Bombea(ByVal ms As Integer)
        Dim fin As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until Now > fin
    End Sub

    ''' <summary>Form1 started as Application.Run starts it: shown, then activated.</summary>
    Protected Shared Function NuevoForm1() As Form1
        Dim f As New Form1
        f.Show()
        f.Activate()
        Bombea(300)
        Return f
    End Function

    ''' <summary>The notice of that Name that is up, or Nothing.</summary>
    Protected Shared Function Aviso(ByVal nombre As String) As TaskBarNotifier
        Return Application.OpenForms.OfType(Of TaskBarNotifier).FirstOrDefault(Function(a) a.Name = nombre And a.Visible)
    End Function

    ''' <summary>What a notice shows: its title, a line break and its text.</summary>
    Protected Shared Function Texto(ByVal aviso As TaskBarNotifier) As String
        Dim campo = Function(n As String) CStr(GetType(TaskBarNotifier).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(aviso))
        Return campo("titulo") & vbLf & campo("contenido")
    End Function

    Protected Shared Function Puerto(ByVal f As Form1) As IO.Ports.SerialPort
        Return CType(GetType(Form1).GetField("_puertolector2", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), IO.Ports.SerialPort)
    End Function

    ''' <summary>A reader of that revision plugged in: its line is the pty "puerto".</summary>
    Protected Sub Enchufa(ByVal revision As String)
        If socat Is Nothing Then
            IO.Directory.CreateDirectory(Carpeta)
            socat = Process.Start("socat", String.Format("pty,raw,echo=0,link={0}/puerto pty,raw,echo=0,link={0}/lector", Carpeta))
            Do Until IO.File.Exists(Carpeta & "/lector")
                Threading.Thread.Sleep(20)
            Loop
        End If
        IO.File.WriteAllText(Carpeta & "/usb", "10C4 EA60 " & revision & " " & Carpeta & "/puerto" & vbLf)
    End Sub

    Protected Sub Desenchufa()
        IO.File.Delete(Carpeta & "/usb")
    End Sub

    ''' <summary>
    ''' The reader sends the text; then the port's DataReceived is raised, which Mono never does.
    ''' </summary>
    Protected Sub Lee(ByVal f As Form1, ByVal texto As String)
        Using lector As New IO.FileStream(Carpeta & "/lector", IO.FileMode.Open, IO.FileAccess.Write)
            Dim datos() As Byte = Text.Encoding.ASCII.GetBytes(texto)
            lector.Write(datos, 0, datos.Length)
        End Using
        Dim p As IO.Ports.SerialPort = Puerto(f)
        Do Until p.BytesToRead = texto.Length
            Threading.Thread.Sleep(10)
        Loop
        GetType(IO.Ports.SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(IO.Ports.SerialDataReceivedEventArgs)}, Nothing).Invoke(p, New Object() {Nothing})
        Bombea(300)
    End Sub
End Class
