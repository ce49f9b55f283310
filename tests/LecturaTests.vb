''' <summary>
''' Chip readings: the reader's lines reach a focused TextBox of a form of the test, the active
''' application. Each line ends in CR LF, as the reader sends it.
''' </summary>
Public Class LecturaTests
    Inherits Prueba

    ''' <summary>
    ''' A plain reading of 33 characters: U, FDXA, the 23-digit code 96400000985112000123456, a star
    ''' and four characters. Without 23_digitos, its last 15 digits are typed.
    ''' </summary>
    Private Const Simple33 As String = "UFDXA96400000985112000123456*1A2B"
    ''' <summary>
    ''' A memory line is a normal line behind 0001 and a star. The same code is expected to be
    ''' typed, with a notice whose text mentions memoria.
    ''' </summary>
    Private Const Memoria38 As String = "0001*" & Simple33
    Private Const Hdx24 As String = "UHDX941000012345678*3C4D"
    Private Const MemoriaHdx29 As String = "0001*" & Hdx24
    Private Const MemoriaV830 As String = "0001*UFDXB999002013082003*7881"
    Private Const V8Fdx25 As String = "UFDXB999002013082003*5D25"

    ''' <summary>
    ''' The test's own form, with this box focused, plays the application that receives the typed
    ''' codes.
    ''' </summary>
    Private ReadOnly Destino As New TextBox With {.Multiline = True, .AcceptsReturn = True}

    ''' <summary>
    ''' Writes settings.ini, plugs in a compatible reader and starts Form1. It then shows and
    ''' focuses Destino in another form, so that the keystrokes land there rather than in Form1.
    ''' </summary>
    Private Function Lector(ByVal ajustes As String) As Form1
        IO.File.WriteAllText(Ini, ajustes)
        Enchufa("0100")
        Dim f As Form1 = NuevoForm1()
        Dim aplicacion As New Form
        aplicacion.Controls.Add(Destino)
        aplicacion.Show()
        aplicacion.Activate()
        Destino.Focus()
        Bombea(300)
        Return f
    End Function

    Private Function Tecleado() As String()
        ' Splits on any of the three line-break forms and drops empty pieces, so that only the
        ' typed codes remain.
        Return Destino.Text.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub CadaTipoDeLineaTecleaSuCodigo()
        ' notificacion_leido=true makes each reading show a ChipLeido notice, whose text is the
        ' 15-digit code.
        Dim f As Form1 = Lector("[General]" & vbLf & "notificacion_leido=true" & vbLf)
        Lee(f, V8Fdx25 & vbCrLf)
        Assert.Equal("999002013082003", Texto(Aviso("ChipLeido")).Split(CChar(vbLf))(1))
        For Each linea In {Simple33, Memoria38, Hdx24, MemoriaHdx29, MemoriaV830}
            Lee(f, linea & vbCrLf)
        Next
        ' Memory lines and HDX lines may be typed later, so the test waits before reading Destino.
        Bombea(1500)
        ' Every line type, memory lines included, gives a 15-digit code: the last 15 of a 23-digit
        ' FDXA code, or the whole code of an HDX or FDXB line.
        Assert.Equal({"999002013082003", "985112000123456", "985112000123456", "941000012345678", "941000012345678", "999002013082003"}, Tecleado())
        Assert.Contains("memoria", Texto(Aviso("Memoria")).ToLower)
    End Sub

    <Fact>
    Public Sub Con23DigitosTecleaElCodigoEntero()
        ' With 23_digitos and v23d=V, FDXA lines type all 23 digits, while the FDXB line still
        ' types its 15. With no notificacion_leido, no ChipLeido notice is shown.
        Dim f As Form1 = Lector("[General]" & vbLf & "23_digitos=true" & vbLf & "[Opciones]" & vbLf & "v23d=V" & vbLf)
        For Each linea In {Simple33, Memoria38, V8Fdx25}
            Lee(f, linea & vbCrLf)
        Next
        Assert.Equal({"96400000985112000123456", "96400000985112000123456", "999002013082003"}, Tecleado())
        Assert.Null(Aviso("ChipLeido"))
    End Sub

    <Fact>
    Public Sub SinEnviarDatosNoSeTecleaNada()
        Dim f As Form1 = Lector("")
        ' Sending starts on, so this click turns it off, as OpcionesTests sees with enviar_datos
        ' becoming false.
        f.EnviarDatosMenuItem.PerformClick()
        For Each linea In {Simple33, Hdx24, V8Fdx25, Memoria38, MemoriaHdx29, MemoriaV830}
            Lee(f, linea & vbCrLf)
        Next
        Assert.Empty(Tecleado())
    End Sub

    <Fact>
    Public Sub UnaLecturaQueLlegaMientrasEsperaUnHdxSeTecleaUnaVez()
        Dim f As Form1 = Lector("")
        ' The timer fires while the first Lee is still pumping, so an FDXB line arrives while the
        ' HDX reading is pending. It disposes itself, so it fires only once. The expected order is
        ' the HDX code, then the FDXB code, then the plain one, each typed once.
        Dim reloj As New Timer With {.Interval = 300, .Enabled = True}
        AddHandler reloj.Tick, Sub()
                                   reloj.Dispose()
                                   Lee(f, V8Fdx25 & vbCrLf)
                               End Sub
        Lee(f, Hdx24 & vbCrLf)
        Lee(f, Simple33 & vbCrLf)
        Assert.Equal({"941000012345678", "999002013082003", "985112000123456"}, Tecleado())
    End Sub

    <Fact>
    Public Sub UnaLineaEnDosTrozosSeLeeUnaVezEntera()
        Dim f As Form1 = Lector("")
        ' Half a line with no CR LF types nothing yet.
        Lee(f, "UFDXB99900")
        Assert.Empty(Tecleado())
        ' This text completes the first line. UFDXB12345* gives no code, so only two codes are
        ' expected in all.
        Lee(f, "2013082003*5D25" & vbCrLf & "UFDXB12345*" & vbCrLf)
        Lee(f, V8Fdx25 & vbCrLf)
        Assert.Equal({"999002013082003", "999002013082003"}, Tecleado())
    End Sub
End Class
