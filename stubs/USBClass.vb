''' <summary>
''' Stand-in for USBClassLibrary, which finds USB devices and reports their arrival and removal on
''' Windows. Here the attached devices are the lines of the text file that the environment variable
''' USBCLASS_DEVICES names, one a line: vendor, product and revision in hex, then the port, e.g.
''' "10C4 EA60 0100 /tmp/lector". No variable or no file: no device.
''' </summary>
Namespace USBClassLibrary

    Public Class USBClass

        Public Class DeviceProperties
            Public Mi_hardware_id As String = ""
            Public COMPort As String = ""
        End Class

        Public Class USBDeviceEventArgs
            Inherits EventArgs
        End Class

        Public Event USBDeviceAttached(ByVal sender As Object, ByVal e As USBDeviceEventArgs)
        Public Event USBDeviceRemoved(ByVal sender As Object, ByVal e As USBDeviceEventArgs)

        Private WithEvents reloj As Timer
        Private formulario As Control
        Private anteriores As String() = {}

        Private Shared Function Dispositivos() As String()
            Dim fichero As String = Environment.GetEnvironmentVariable("USBCLASS_DEVICES")
            If String.IsNullOrEmpty(fichero) OrElse Not IO.File.Exists(fichero) Then Return New String() {}
            Return Array.FindAll(IO.File.ReadAllLines(fichero), Function(l) l.Trim <> "")
        End Function

        ''' <summary>
        ''' Finds the first device of that vendor and product. Its hardware id is
        ''' usb\vid_XXXX&amp;pid_XXXX&amp;rev_XXXX in lower case.
        ''' </summary>
        Public Shared Function GetUSBDevice(ByVal VID As UInteger, ByVal PID As UInteger, ByRef DP As DeviceProperties, ByVal GetCOMPort As Boolean) As Boolean
            For Each linea As String In Dispositivos()
                Dim campos() As String = linea.Split(New Char() {" "c, ControlChars.Tab}, 4, StringSplitOptions.RemoveEmptyEntries)
                If campos.Length >= 3 AndAlso Convert.ToUInt32(campos(0), 16) = VID AndAlso Convert.ToUInt32(campos(1), 16) = PID Then
                    DP.Mi_hardware_id = String.Format("usb\vid_{0}&pid_{1}&rev_{2}", campos(0), campos(1), campos(2)).ToLower
                    If GetCOMPort And campos.Length = 4 Then DP.COMPort = campos(3).Trim
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' From True on, a change in the list raises USBDeviceAttached or USBDeviceRemoved on the
        ''' form's thread (a timer of that thread reads the list twice a second).
        ''' </summary>
        Public Sub RegisterForDeviceChange(ByVal Register As Boolean, ByVal Form As Control)
            If reloj Is Nothing Then reloj = New Timer With {.Interval = 500}
            formulario = Form
            anteriores = Dispositivos()
            reloj.Enabled = Register
        End Sub

        ''' <summary>
        ''' Windows tells device changes by window messages; none come here, the timer finds them.
        ''' </summary>
        Public Sub ProcessWindowsMessage(ByRef m As Message)
        End Sub

        Private Sub reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles reloj.Tick
            If formulario.IsDisposed Then
                reloj.Stop()
                Return
            End If
            ' The list is taken before the events, for a handler may pump messages and so tick again.
            Dim previos() As String = anteriores
            anteriores = Dispositivos()
            For Each linea As String In anteriores
                If Array.IndexOf(previos, linea) < 0 Then RaiseEvent USBDeviceAttached(Me, New USBDeviceEventArgs)
            Next
            For Each linea As String In previos
                If Array.IndexOf(anteriores, linea) < 0 Then RaiseEvent USBDeviceRemoved(Me, New USBDeviceEventArgs)
            Next
        End Sub
    End Class
End Namespace
