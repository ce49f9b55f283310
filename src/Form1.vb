' Runs a tray-resident bridge between one USB serial reader and whatever window has focus: it
' watches for the device, opens its COM port, filters and buffers the incoming text, splits it
' into lines and types each recognised chip code with SendKeys, optionally showing a popup. Load,
' device attach and removal, and the one-second retry timer all go through USBIntentaconectar,
' which keeps conectado, num_puerto and the tray icon in step with the port. Serial data arrives
' on a worker thread and is marshalled with Invoke to EscribirAux, which appends to texto_aux and
' lets extrae_rs232 route lines by length to the escribe_grid writers. Menu options are mirrored
' in settings.ini beside the executable, read in Load and rewritten on each toggle, and every text
' comes from the MultiLenguaje object m, which must exist before InicioComponentes or any notice
' runs.
Imports System
Imports System.IO.Ports
Imports System.Data
Imports System.Text
Imports System.Net
Imports System.Drawing
Imports System.Reflection
Imports Datatransfer2.Form1
Imports USBClassLibrary

Public Class Form1
    'declaraciones utilizadas por la libreria USB class
    Dim USBpuerto As New USBClass
    ''' <summary>
    ''' Filled by GetUSBDevice on each check; its hardware id and COMPort decide whether the device
    ''' is accepted and which port to open.
    ''' </summary>
    Dim USBpropiedades As New USBClass.DeviceProperties
    'declaracion una variabe donde guardar el objeto creado para la gestion de lenguajes
    Dim m As MultiLenguaje
    ''' <summary>
    ''' Replaced by a new SerialPort on every open; because the field is WithEvents, each assignment
    ''' moves the Handles DataReceived hookup to the new instance, and cierra_puerto leaves it
    ''' Nothing.
    ''' </summary>
    Private WithEvents puertolector2 As SerialPort
    ''' <summary>
    ''' Port name of the last accepted device, set just before abre_puerto reads it.
    ''' </summary>
    Private num_puerto As String = ""
    ''' <summary>
    ''' Index in texto_aux.Lines of the first line extrae_rs232 still has to look at; it only moves
    ''' forward.
    ''' </summary>
    Dim linea_grid As Long = 0
    ''' <summary>
    ''' One notifier per kind of notice, all built in Load and reused for every Show.
    ''' </summary>
    Private WithEvents NotificacionConectado As TaskBarNotifier
    Private WithEvents NotificacionDEsConectado As TaskBarNotifier
    Private WithEvents Notificacionconectando As TaskBarNotifier
    Private WithEvents NotificacionchipLeido As TaskBarNotifier
    Private WithEvents Notificacionmemoria As TaskBarNotifier
    Private WithEvents Notificacionincompatible As TaskBarNotifier
    Private conectado As Boolean = False 'Controla si estaba conectado el en periodo anterior
    ' Vuelve a intentar la conexion cuando el puerto no abre.
    Private WithEvents reintento As New Timer With {.Interval = 1000}
    Dim ItemLogo As ToolStripLogo

    ''' <summary>
    ''' Replaces m first so InicioComponentes reads the new culture, and saves the culture so the
    ''' next Load starts in it; the menu is hidden while its labels change and shown again
    ''' afterwards.
    ''' </summary>
    Public Sub CambioIdioma(ByVal Cult As String)
        m = New MultiLenguaje(Cult)
        Dim localiza As String = My.Application.Info.DirectoryPath + "\settings.ini"
        Call INIWrite(localiza, "General", "Cultura", Cult) ' Generamos el valor a guardar en el fichero
        Me.Menu1.Hide()
        InicioComponentes()
        Me.Menu1.Show()
    End Sub
    ''' <summary>
    ''' These wrappers and the language menu handlers below pass the same culture names to
    ''' CambioIdioma.
    ''' </summary>
    Sub Español()
        CambioIdioma("es-ES")
    End Sub
    Sub Aleman()
        CambioIdioma("de-DE")
    End Sub
    Sub Frances()
        CambioIdioma("fr-FR")
    End Sub
    Sub Ingles()
        CambioIdioma("en-US")
    End Sub

    Sub Portugues()
        CambioIdioma("pt-PT")
    End Sub

    ''' <summary>
    ''' Order matters: m must exist before InicioComponentes and any notice, the notifiers must be
    ''' built before the first USBIntentaconectar can show one, and the USB handlers are attached
    ''' before registration so any event raised afterwards already has a handler.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim localiza As String = My.Application.Info.DirectoryPath + "\settings.ini" ' localizacion del archivo de inicio
        Dim Cult As String
        ' With the key absent, es-ES is used.
        Cult = INIRead(localiza, "General", "Cultura", "es-ES") ' el ultimo valor es el valor por defecto por si da un error
        m = New MultiLenguaje(Cult)


        Me.ItemLogo = New ToolStripLogo 'logo de la empresa
        Me.ItemLogo.BackColor = Color.White
        ' Inserted at index 0, so the logo sits above the designer's menu items.
        Me.Menu1.Items.Insert(0, Me.ItemLogo)
        Menu1.Items(0).BackColor = Color.White
        InicioComponentes()

        ' The form is only a holder. Readings are buffered in the hidden texto_aux, and the user
        ' works through the tray icon menu. The hide waits until the form is activated: the show
        ' that runs this Load makes the form visible once Load returns, and a window manager maps
        ' it only later.
        AddHandler Me.Activated, Sub() Me.Hide()
        Dim leido As String = "" 'variable para guardar las opciones leidas del fichero .ini
        Try

            ' The v23d key only decides whether TS23 is offered; any value other than V or v,
            ' including the default -, hides it and forces 23-digit mode off, whatever 23_digitos
            ' says.
            leido = INIRead(My.Application.Info.DirectoryPath & "\settings.ini", "Opciones", "v23d", "-")
            If leido.ToUpper = "V" Then 'tiene el comando para gestionar los 23 digitos
                TS23.Visible = True 'con el mostraremos la opcion de configurar esos digitos
                leido = INIRead(My.Application.Info.DirectoryPath & "\settings.ini", "General", "23_digitos", "-") 'variable para guardar las opciones leidas del fichero .ini
                ' Flags are compared to the string true that the click handlers write; a missing
                ' key yields - and counts as off.
                If leido = "true" Then
                    TS23.Checked = True
                Else
                    TS23.Checked = False
                End If
            Else
                TS23.Visible = False ' No muestra opcion
                TS23.Checked = False ' no tiene funcion de gestion de 23 opciones
            End If
            leido = INIRead(My.Application.Info.DirectoryPath & "\settings.ini", "General", "notificacion_leido", "-") 'variable para guardar las opciones leidas del fichero .ini
            If leido = "true" Then
                TSNotificacion_chip.Checked = True
            Else
                TSNotificacion_chip.Checked = False
            End If
            leido = INIRead(My.Application.Info.DirectoryPath & "\settings.ini", "General", "inicio_automatico", "-") 'variable para guardar las opciones leidas del fichero .ini
            If leido = "true" Then
                TInicioAutomatico.Checked = True
            Else
                TInicioAutomatico.Checked = False
            End If

            ' A missing key keeps the designer's default, checked.
            leido = INIRead(My.Application.Info.DirectoryPath & "\settings.ini", "General", "enviar_datos", "true")
            If leido = "true" Then
                EnviarDatosMenuItem.Checked = True
            Else
                EnviarDatosMenuItem.Checked = False
            End If

            ' Automatic search always starts unchecked; it is not read from the file.
            TSBusquedaAutomatica.Checked = False

        Catch ex As Exception
            ' A failure here leaves the options not yet read at their designer values, and Load
            ' carries on to set up the notices and USB.
            MsgBox("Error in settings.ini" & vbCrLf & Err.Description)
        End Try

        NotificacionConectado = New TaskBarNotifier
        NotificacionConectado.Name = "Conectado"
        ' Each bitmap is loaded from an embedded resource found through Me.GetType(), and every
        ' notifier is given the same magenta color argument.
        NotificacionConectado.SetBackgroundBitmap(New Bitmap(Me.GetType(), "conectado.bmp"), Color.FromArgb(255, 0, 255))
        NotificacionConectado.TitleRectangle = New Rectangle(30, 15, 150, 20)
        NotificacionConectado.TextRectangle = New Rectangle(-30, 15, 150, 50)
        NotificacionConectado.NormalContentColor = Color.White
        NotificacionConectado.NormalTitleColor = Color.White
        NotificacionConectado.NormalTitleFont = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
        NotificacionDEsConectado = New TaskBarNotifier
        NotificacionDEsConectado.Name = "Desconectado"
        NotificacionDEsConectado.SetBackgroundBitmap(New Bitmap(Me.GetType(), "desconectado.bmp"), Color.FromArgb(255, 0, 255))
        NotificacionDEsConectado.TitleRectangle = New Rectangle(20, 15, 350, 20)
        NotificacionDEsConectado.TextRectangle = New Rectangle(20, 15, 350, 50)
        NotificacionDEsConectado.NormalContentColor = Color.White
        NotificacionDEsConectado.NormalTitleColor = Color.White
        NotificacionDEsConectado.NormalTitleFont = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
        ' The connecting notice keeps the notifier's own rectangles and colors; only its bitmap is
        ' set.
        Notificacionconectando = New TaskBarNotifier
        Notificacionconectando.Name = "Conectando"
        Notificacionconectando.SetBackgroundBitmap(New Bitmap(Me.GetType(), "conectando.bmp"), Color.FromArgb(255, 0, 255))
        Notificacionmemoria = New TaskBarNotifier
        Notificacionmemoria.Name = "Memoria"
        Notificacionmemoria.SetBackgroundBitmap(New Bitmap(Me.GetType(), "chip.bmp"), Color.FromArgb(255, 0, 255))
        Notificacionmemoria.TitleRectangle = New Rectangle(0, 0, 250, 20)
        Notificacionmemoria.NormalTitleColor = Color.White
        Notificacionmemoria.NormalTitleFont = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
        Notificacionincompatible = New TaskBarNotifier
        Notificacionincompatible.Name = "Incompatible"
        Notificacionincompatible.SetBackgroundBitmap(New Bitmap(Me.GetType(), "incompatible.bmp"), Color.FromArgb(255, 0, 255))
        Notificacionincompatible.TitleRectangle = New Rectangle(17, 15, 250, 20)
        Notificacionincompatible.TextRectangle = New Rectangle(-55, 20, 250, 50)
        Notificacionincompatible.NormalContentColor = Color.White
        Notificacionincompatible.NormalTitleColor = Color.White
        Notificacionincompatible.NormalTitleFont = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)
        ' Chip-read and memory notices share chip.bmp; only the chip-read one lays out a content
        ' line, used for the code itself.
        NotificacionchipLeido = New TaskBarNotifier
        NotificacionchipLeido.Name = "ChipLeido"
        NotificacionchipLeido.SetBackgroundBitmap(New Bitmap(Me.GetType(), "chip.bmp"), Color.FromArgb(255, 0, 255))
        NotificacionchipLeido.TitleRectangle = New Rectangle(0, 0, 250, 20)
        NotificacionchipLeido.TextRectangle = New Rectangle(-30, 15, 250, 50)
        NotificacionchipLeido.NormalContentColor = Color.Black
        NotificacionchipLeido.NormalContentFont = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point)
        NotificacionchipLeido.NormalTitleColor = Color.White
        NotificacionchipLeido.NormalTitleFont = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)

        'maneja los eventos USB (Library for USB Class)
        AddHandler USBpuerto.USBDeviceAttached, AddressOf USB_Conectado
        AddHandler USBpuerto.USBDeviceRemoved, AddressOf USB_Desconectado

        'registra los dispositivos que conecten
        USBpuerto.RegisterForDeviceChange(True, Me)
        ' The first check runs now, so a reader already plugged in is opened without waiting for
        ' an attach event.
        USBIntentaconectar() ' Inicializa las variables USBpropiedades de mi_hardware

    End Sub

    ' intenta conectar y raporta si es posible
    Private Function USBIntentaconectar() As Boolean
        Try
            ' On a True result the code reads USBpropiedades below, so the query is what fills it.
            If USBClass.GetUSBDevice(&H10C4, &HEA60, USBpropiedades, True) Then
                ' Only an exact match of this full id string proceeds; any other id, even one
                ' differing only in its last segment, takes the incompatible path.
                If USBpropiedades.Mi_hardware_id <> "usb\vid_10c4&pid_ea60&rev_0100" Then

                    ' mostrar cartel de no apto para la actualizacion
                    notificacion_incompatible()
                    'nuevo icono
                    Me.NotifyIcon2.Icon = GetEmbeddedIcon("Datatransfer2.Icon2.ico")
                    Me.conectado = False
                    Exit Function
                Else
                    Me.num_puerto = USBpropiedades.COMPort
                    ' An attach event for some other device also lands here; with conectado
                    ' already True nothing is reopened, so the open port and the buffered lines
                    ' stay as they are.
                    If Me.conectado Then
                        ' no hace nada ya que ya esta conectado
                    Else
                        'nuevo icono
                        Me.NotifyIcon2.Icon = GetEmbeddedIcon("Datatransfer2.Icon3.ico")
                        If Not abre_puerto() Then
                            ' Retries a second later through reintento. Each try queries the device
                            ' again, so unplugging the reader ends the retries through the Else branch.
                            reintento.Start()
                            Exit Function
                        Else
                            'nuevo icono
                            Me.NotifyIcon2.Icon = GetEmbeddedIcon("Datatransfer2.Icon1.ico")
                            notificacion_conectado()
                            Me.conectado = True
                            'nuevo icono
                            Me.NotifyIcon2.Icon = GetEmbeddedIcon("Datatransfer2.Icon1.ico")
                            Return True
                        End If
                    End If
                End If
            Else
                ' No matching device is present, which is also how a removal looks; the port is
                ' closed and the user told only on the connected-to-absent change, so removing
                ' unrelated devices stays silent.
                If Me.conectado Then
                    cierra_puerto()
                    notificacion_desconectado()
                    'nuevo icono
                    Me.NotifyIcon2.Icon = GetEmbeddedIcon("Datatransfer2.Icon2.ico")
                    Me.conectado = False

                Else
                    'nuevo icono
                    Me.NotifyIcon2.Icon = GetEmbeddedIcon("Datatransfer2.Icon2.ico")
                End If
                Return False
            End If
        Catch ex As Exception
            ' Any exception, including a failed icon lookup, ends in a message box and the
            ' Function's default False.
            MsgBox("Error: " & ex.Message)
        End Try
    End Function

    Private Sub reintento_Tick() Handles reintento.Tick
        ' Stopped first so each Start yields exactly one more attempt; USBIntentaconectar starts
        ' it again only if the open fails again.
        reintento.Stop()
        USBIntentaconectar()
    End Sub

    ''' <summary>
    ''' Attach and removal both just re-run the check, so which device raised the event does not
    ''' matter; state follows the query result.
    ''' </summary>
    Private Sub USB_Conectado(ByVal sender As Object, ByVal e As USBClass.USBDeviceEventArgs)
        USBIntentaconectar()
    End Sub

    Private Sub USB_Desconectado(ByVal sender As Object, ByVal e As USBClass.USBDeviceEventArgs)
        USBIntentaconectar()
    End Sub

    ''' <summary>
    ''' Every message is passed to USBpuerto first, so the device-change registration made in Load
    ''' can raise USBDeviceAttached and USBDeviceRemoved; handing it on to MyBase afterwards keeps
    ''' normal form behavior.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        'Handle The Windows Messages
        USBpuerto.ProcessWindowsMessage(msg)

        'To not destroy what the base form does
        MyBase.WndProc(msg)
    End Sub

    Private Function comprueba_COM() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh SerialPort on num_puerto each time and reports whether it opened. An
    ''' exception from Open returns False with no message, while the IsOpen check shows one; either
    ''' way USBIntentaconectar schedules a retry.
    ''' </summary>
    Private Function abre_puerto() As Boolean

        Call Application.DoEvents()
        Try
            ' On the first call, and after cierra_puerto, puertolector2 is Nothing; the resulting
            ' exception is swallowed, so no null check is needed.
            Call puertolector2.Dispose()
        Catch ex As Exception

        End Try

        puertolector2 = New System.IO.Ports.SerialPort
        Try
            With puertolector2
                .PortName = Me.num_puerto
                ' Only baud rate and parity are set; data bits, stop bits and handshake stay at
                ' SerialPort defaults, and RTS and DTR are held low.
                .BaudRate = 9600 'configuracion usb-rxd FTDI
                .Parity = System.IO.Ports.Parity.None ' None
                .RtsEnable = False ' procesado manual de la linea
                .DtrEnable = False
                .Open()
                If (.IsOpen = False) Then
                    MsgBox("Unable to open serial port")
                    Return False
                Else
                    Return True
                End If
            End With
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub cierra_puerto()
        Try
            If Not puertolector2 Is Nothing Then
                puertolector2.Dispose()
                puertolector2 = Nothing
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Waits tiempo seconds by polling the clock while pumping messages with DoEvents, so the UI
    ''' stays responsive and other Invoke callbacks, new serial data included, run inside the wait.
    ''' The loop ends once Now passes the deadline, so espera(1) lasts just over one second.
    ''' </summary>
    Public Sub espera(ByVal tiempo As Double) ' en segundos
        Static t_actual As Date
        Static t_final As Date
        t_actual = Now

        t_final = t_actual.AddSeconds(tiempo)
        Do
            t_actual = Now
            System.Windows.Forms.Application.DoEvents()
        Loop Until t_actual > t_final
    End Sub

    ' programa reloj
    Private Sub SerialPort_OnComm() Handles puertolector2.DataReceived
        Dim returnString As String
        Try
            If Me.puertolector2.BytesToRead = 0 Then Exit Sub
            ' ReadExisting takes whatever is buffered, so one reading may arrive split over
            ' several events; lines are assembled later in texto_aux.
            returnString = puertolector2.ReadExisting
            If returnString.Length = 0 Then Exit Sub
            ' Mostrar dato en text_box
            returnString = limpia(returnString)
            Me.Invoke(New delegado(AddressOf EscribirAux), New Object() {returnString})

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
    Private Delegate Sub delegado(ByVal texto As String)

    ''' <summary>
    ''' Appends each chunk and re-scans at once, so a reading is parsed as soon as its closing CR
    ''' has arrived; a reading split across chunks is parsed when its last piece comes. Exceptions
    ''' from the writers end here silently.
    ''' </summary>
    Private Sub EscribirAux(ByVal texto As String)
        Try
            ' Each CR of the reader ends a line, given as LF: Mono's RichTextBox takes no lone CR
            ' as a line break.
            Me.texto_aux.AppendText(texto.Replace(vbCr, vbLf))
            Call extrae_rs232()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Routes complete lines by length alone: 33 and 38 characters go to the caballos writers, 24
    ''' and 29 to the HDX ones, 30 and 25 to the V8 memory and FDX ones. The loop stops at
    ''' Lines.Length - 2 because the last entry is the text after the final line break, either empty
    ''' or a reading still arriving. A line of any other length does not move linea_grid, so it is
    ''' looked at again on the next call unless a later line matches.
    ''' </summary>
    Private Sub extrae_rs232()
        Dim i As Integer

        ' Writers other than the 24-character one advance linea_grid only after they return, so a
        ' line whose writer throws is tried again with the next chunk.
        For i = CInt(linea_grid) To Me.texto_aux.Lines.Length - 2

            If Me.texto_aux.Lines(i).Length = 33 Then
                Call escribe_grid_simple_caballos(Me.texto_aux.Lines(i))
                linea_grid = i + 1
            ElseIf Me.texto_aux.Lines(i).Length = 38 Then
                Call escribe_grid_memoria_caballos(Me.texto_aux.Lines(i))
                linea_grid = i + 1
            ElseIf Me.texto_aux.Lines(i).Length = 24 Then
                ' Moved past first: readings that arrive while this writer waits are parsed from
                ' the next line.
                linea_grid = i + 1
                Call escribe_grid_simple_hdx(Me.texto_aux.Lines(i))
            ElseIf Me.texto_aux.Lines(i).Length = 29 Then
                Call escribe_grid_memoria_hdx(Me.texto_aux.Lines(i))
                linea_grid = i + 1
            ElseIf Me.texto_aux.Lines(i).Length = "0001*UFDXB999002013082003*7881".Length Then
                Call escribe_grid_memoria_caballos_V8(Me.texto_aux.Lines(i))
                linea_grid = i + 1
            ElseIf Me.texto_aux.Lines(i).Length = "UFDXB999002013082003*5D25".Length Then
                Call escribe_grid_simple_v8_FDX(Me.texto_aux.Lines(i))
                linea_grid = i + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only lines starting with UHDX are used; Substring(4, 15) covers indexes 4 to 18 of the
    ''' 24-character line. It is the only writer that waits after typing, and during that second
    ''' later readings can be parsed and typed.
    ''' </summary>
    Private Sub escribe_grid_simple_hdx(ByVal cadena As String)
        If cadena.StartsWith("UHDX") Then
            Dim chip As String = ""
            chip = cadena.Substring(4, 15).Trim '14 caracteres de numero de microchip
            If Me.EnviarDatosMenuItem.Checked Then
                ' SendKeys types into whichever window has focus, so the code plus CR arrives
                ' there as typed text followed by Enter.
                System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter

                espera(1) 'esperar un segundo
            End If
            If Me.TSNotificacion_chip.Checked Then
                Call notificacion_chipleido(chip)
            End If
        End If

    End Sub
    ''' <summary>
    ''' For 25-character lines such as UFDXB999002013082003*5D25, Substring(5, 15) yields
    ''' 999002013082003. With TS23 on, Substring(5, 23) needs 28 characters, so on such a line it
    ''' throws and the Catch falls back to the same 15.
    ''' </summary>
    Private Sub escribe_grid_simple_v8_FDX(ByVal cadena As String)
        Dim chip As String
        If Me.TS23.Checked Then 'si utiliza los 23 digitos

            Try

                chip = cadena.Substring(5, 23).Trim 'Con codigo de pais
            Catch ex As Exception

                chip = cadena.Substring(5, 15).Trim '14 caracteres de numero de microchip
            End Try
        Else
            chip = cadena.Substring(5, 15).Trim '14 caracteres de numero de microchip
        End If
        If Me.EnviarDatosMenuItem.Checked Then
            System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter'
        End If
        If Me.TSNotificacion_chip.Checked Then
            Call notificacion_chipleido(chip)
        End If

    End Sub

    ''' <summary>
    ''' Reads 15 characters from index 10: for 0001*UFDXB999002013082003*7881 that is
    ''' 999002013082003. The memory notice needs the 0001* prefix and the option, but the code is
    ''' typed for every 30-character line while sending is on; no chip-read notice is shown.
    ''' </summary>
    Private Sub escribe_grid_memoria_caballos_V8(ByVal cadena As String)
        Dim chip As String = ""
        If cadena.StartsWith("0001*") Then
            If Me.TSNotificacion_chip.Checked Then
                Call notificacion_memoria()
            End If
        End If

        chip = cadena.Substring(10, 15).Trim '14 caracteres de numero de microchip
        If Me.EnviarDatosMenuItem.Checked Then
            System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter
        End If

    End Sub
    ''' <summary>
    ''' For 33-character lines, TS23 takes 23 characters from index 5, otherwise 15 from index 13,
    ''' which are the last 15 of that same span since 5 + 23 = 13 + 15 = 28.
    ''' </summary>
    Private Sub escribe_grid_simple_caballos(ByVal cadena As String)
        Dim chip As String
        If Me.TS23.Checked Then 'si utiliza los 23 digitos

            chip = cadena.Substring(5, 23).Trim 'Con codigo de pais
        Else
            chip = cadena.Substring(13, 15).Trim '14 caracteres de numero de microchip
        End If
        If Me.EnviarDatosMenuItem.Checked Then
            System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter'
        End If
        If Me.TSNotificacion_chip.Checked Then
            Call notificacion_chipleido(chip)
        End If

    End Sub

    ''' <summary>
    ''' Reads 15 characters from index 9 of the 29-character line; only the memory notice is shown,
    ''' never the chip-read one.
    ''' </summary>
    Private Sub escribe_grid_memoria_hdx(ByVal cadena As String)
        Dim chip As String = ""
        ' The notice needs both the "0001*" prefix and the notification option. The code is sent
        ' either way, as long as sending is on.
        If cadena.StartsWith("0001*") And Me.TSNotificacion_chip.Checked Then
            Call notificacion_memoria()
        End If

        chip = cadena.Substring(9, 15).Trim '14 caracteres de numero de microchip
        If Me.EnviarDatosMenuItem.Checked Then
            System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter
        End If

    End Sub

    ''' <summary>
    ''' For 38-character lines, takes 23 characters from index 10; without TS23 the last 15 of them,
    ''' from offset 8, are sent, the same tail the 33-character writer keeps. Only the memory notice
    ''' is shown.
    ''' </summary>
    Private Sub escribe_grid_memoria_caballos(ByVal cadena As String)
        Dim chip As String = ""
        If cadena.StartsWith("0001*") Then
            If Me.TSNotificacion_chip.Checked Then
                Call notificacion_memoria()
            End If
        End If
        chip = cadena.Substring(10, 23).Trim 'Con codigo de pais

        If Not Me.EnviarDatosMenuItem.Checked Then
            ' el envio de datos esta desactivado
        ElseIf Not Me.TS23.Checked Then 'si no utiliza los 23 digitos
            chip = chip.Substring(8, 15) 'ultimos 15 digitos
            System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter
        Else
            System.Windows.Forms.SendKeys.Send(chip & Chr(13)) ' enter
        End If

    End Sub
    ''' <summary>
    ''' Keeps digits (codes 48-57), @ and A-Z (64-90), * and CR, and drops everything else, LF,
    ''' spaces and lowercase included; for example UHDX 12ab followed by CR LF becomes UHDX12
    ''' followed by CR. With LF dropped, CR is the only line end left for EscribirAux to convert.
    ''' And binds tighter than Or, so each range test pairs correctly.
    ''' </summary>
    Private Function limpia(ByVal cadena As String) As String
        Dim i As Integer
        Dim texto As String = ""
        'esta funcion lee una cadena y limpia lo que salga de los caracteres ASCII
        For i = 0 To cadena.Length - 1 ' vamos leyendo correlativamente la cadena, letra por letra
            'se trata de solo aceptar los numeros y letras en mayusculas
            'ademas se contabilizan los signos * y @
            If Asc(cadena.Chars(i)) > 47 And Asc(cadena.Chars(i)) < 58 Or Asc(cadena.Chars(i)) > 63 And Asc(cadena.Chars(i)) < 91 Or cadena.Chars(i) = "*" Or cadena.Chars(i) = Chr(13) Then
                texto = texto + cadena.Chars(i)
            End If
        Next
        Return texto
    End Function

    ' procesos de notificacion
    Private Sub notificacion_conectado()
        With NotificacionConectado
            .KeepVisibleOnMouseOver = False
            .ReShowOnMouseOver = False
            .Show(m.GetString("Conectado"), "", 100, 2000, 100)
        End With
    End Sub

    Private Sub notificacion_desconectado()
        With NotificacionDEsConectado
            .KeepVisibleOnMouseOver = False
            .ReShowOnMouseOver = False
            .Show(m.GetString("NoConectado"), "", 80, 1500, 80)
        End With
    End Sub
    Private Sub notificacion_incompatible()
        With Notificacionincompatible
            .KeepVisibleOnMouseOver = False
            .ReShowOnMouseOver = False
            .Show(m.GetString("NoCompatible"), "", 50, 1500, 50)
        End With
    End Sub
    Private Sub notificacion_memoria()
        With Notificacionmemoria
            .KeepVisibleOnMouseOver = False
            .ReShowOnMouseOver = False
            .Show(m.GetString("Memoria"), "", 80, 2000, 80)
        End With
    End Sub
    Private Sub notificacion_conectando()
        With Notificacionconectando
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
            .Show(m.GetString("NoConectado"), "", 100, 2000, 100)
        End With
    End Sub
    Private Sub notificacion_chipleido(ByVal cadena As String)
        With NotificacionchipLeido
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
            .Show(m.GetString("ChipLeido"), cadena, 100, 2000, 100)
        End With
    End Sub

    '-----------
    'multiidioma 
    '---------
    Public Sub InicioComponentes()

        Me.TS23.Text = m.GetString("Mostrar23")
        Me.TSNotificacion_chip.Text = m.GetString("NotificarLecturas")
        Me.TInicioAutomatico.Text = m.GetString("InicioWindows")
        Me.TSalir.Text = m.GetString("Salir")
        Me.AcercaDeMenuItem.Text = m.GetString("AcercaDe")
        Me.EnviarDatosMenuItem.Text = m.GetString("EnviarDatos")
        Me.IdiomaLanguageToolStripMenuItem.Text = m.GetString("etiIdioma")

    End Sub

    ''' <summary>
    ''' Disposing the tray icon here removes it from the notification area as the form closes.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        NotifyIcon2.Dispose()
    End Sub
    ''' <summary>
    ''' Each toggle flips Checked itself and then writes the matching true or false string, the text
    ''' Load compares against; if the write throws, the new check state stays on screen but is not
    ''' saved.
    ''' </summary>
    Private Sub TS23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS23.Click
        'Recoge y guarda el valor de los 23 digitos en el archivo de ajustes

        Try
            If Me.TS23.Checked Then
                Me.TS23.Checked = False 'guarda los valores   
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "23_digitos", "false")
            Else
                Me.TS23.Checked = True
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "23_digitos", "true")
            End If
        Catch ex As Exception
            MsgBox("Error in settings.ini")
        End Try
    End Sub
    Private Sub TSNotificacion_chip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSNotificacion_chip.Click
        'Notificacion de chip
        Try
            If Me.TSNotificacion_chip.Checked Then
                Me.TSNotificacion_chip.Checked = False 'guarda los valores   
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "notificacion_leido", "false")
            Else
                Me.TSNotificacion_chip.Checked = True
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "notificacion_leido", "true")
            End If
        Catch ex As Exception
            MsgBox("Error in settings.ini")
        End Try
    End Sub
    ''' <summary>
    ''' The tray icon is disposed before exiting so it does not remain in the notification area.
    ''' </summary>
    Private Sub TSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSalir.Click
        Me.NotifyIcon2.Dispose()
        Application.Exit()
    End Sub
    Private Sub TInicioAutomatico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TInicioAutomatico.Click
        Try
            ' start_Up runs before Checked and the file change, so if it throws, the Catch leaves
            ' both the menu and settings.ini in their old state.
            If Me.TInicioAutomatico.Checked Then

                inicio_windows.start_Up(False)
                Me.TInicioAutomatico.Checked = False 'guarda los valores   
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "inicio_automatico", "false")
            Else
                inicio_windows.start_Up(True)
                Me.TInicioAutomatico.Checked = True
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "inicio_automatico", "true")
            End If
        Catch ex As Exception
            MsgBox("Error in settings.ini")
        End Try
    End Sub
    ' procedimiento que extrae los iconos de los archivos incluidos en el proyecto
    Public Function GetEmbeddedIcon(ByVal strName As String) As Icon
        Return New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strName))
    End Function

    Private Sub Menu1_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu1.Opened

    End Sub

    Private Sub EspañolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EspañolToolStripMenuItem.Click
        CambioIdioma("es-ES")
    End Sub

    Private Sub EnglishToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnglishToolStripMenuItem.Click
        CambioIdioma("en-US")
    End Sub

    Private Sub FrançaisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrançaisToolStripMenuItem.Click
        CambioIdioma("fr-FR")
    End Sub

    Private Sub DeutschToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeutschToolStripMenuItem.Click
        CambioIdioma("de-DE")
    End Sub

    Private Sub PortuguesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortuguesToolStripMenuItem.Click
        CambioIdioma("pt-PT")
    End Sub

    ''' <summary>
    ''' A 23-character code is cut to its last 15 with Substring(8), the same tail the 15-digit
    ''' options use, then sent with the language value from m as query values. The download runs
    ''' synchronously on the UI thread before the popup, so an unreachable server ends in the Catch
    ''' with a message box and no result window.
    ''' </summary>
    Public Sub LeerPaginaWeb(ByVal chip As String)
        Try
            Dim url As String
            Dim idioma As String = m.GetString("idioma")

            If chip.Length = 23 Then ' si tiene la especificacion de 23 digitos lo reducimos 
                chip = chip.Substring(8)
            End If

            url = "http://www.chipsearch.example/resultgadget.aspx?chip=" & chip & "&idioma=" & idioma
            Dim wr As System.Net.WebClient = New System.Net.WebClient
            Dim utf8 As New System.Text.UTF8Encoding()

            Dim returnText As String = ""


            returnText = utf8.GetString(wr.DownloadData(url))
            Me.Menu1.Hide()
            ' The result window is built for the shortened code and is given the same query
            ' address to show.
            Dim buscador As New NotificadorResultados(chip)
            buscador.BackColor = Color.White
            buscador.HoverTitleColor = Color.White
            buscador.NormalContentColor = Color.White
            buscador.KeepVisibleOnMouseOver = True
            buscador.ReShowOnMouseOver = True
            buscador.SetBackgroundBitmap(My.Resources.fondo, Color.FromArgb(255, 0, 255))
            buscador.Show(url, 100, 100)
        Catch ex As Exception
            Dim cadena As String = m.GetString("NoConecta")
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sending is on by default: Load reads this key with true as its fallback, unlike the other
    ''' options.
    ''' </summary>
    Private Sub EnviarDatosMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnviarDatosMenuItem.Click
        Try
            If Me.EnviarDatosMenuItem.Checked Then
                Me.EnviarDatosMenuItem.Checked = False 'guarda los valores   
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "enviar_datos", "false")
            Else
                Me.EnviarDatosMenuItem.Checked = True
                Call INIWrite(My.Application.Info.DirectoryPath & "\settings.ini", "General", "enviar_datos", "true")
            End If
        Catch ex As Exception
            MsgBox("Error in settings.ini")
        End Try
    End Sub

    ''' <summary>
    ''' A new About window is built on every click, with its own background and timings.
    ''' </summary>
    Private Sub AcercaDeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcercaDeMenuItem.Click
        Dim Acerca As New AcercaDe

        With Acerca
            .BackColor = Color.White
            .HoverTitleColor = Color.White
            .NormalContentColor = Color.White
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
            .SetBackgroundBitmap(My.Resources.fondo2, Color.FromArgb(255, 0, 255))

            .Show(100, 3000, 100)
        End With
    End Sub
End Class
