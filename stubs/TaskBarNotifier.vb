''' <summary>
''' Stand-in for the TaskBarNotifier popup library, which no package registry serves: a borderless
''' popup that rises at the bottom right of the screen, stays and goes, with a title and a text
''' drawn over its background image. It never takes the focus. Only the members that the program
''' calls.
''' </summary>
Public Class TaskBarNotifier
    Inherits Form

    Public TitleRectangle As New Rectangle(10, 8, 280, 20)
    Public TextRectangle As New Rectangle(10, 32, 280, 80)
    Public NormalTitleColor As Color = Color.White
    Public HoverTitleColor As Color = Color.White
    Public NormalContentColor As Color = Color.White
    Public NormalTitleFont As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)
    Public NormalContentFont As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
    Public KeepVisibleOnMouseOver As Boolean = True
    Public ReShowOnMouseOver As Boolean = False

    Private Enum Estados
        Apareciendo
        Visible
        Desapareciendo
    End Enum

    Private titulo As String = ""
    Private contenido As String = ""
    Private estado As Estados
    Private inicioFase As Date
    Private tiempoMostrar, tiempoQuedar, tiempoOcultar As Integer
    Private ratonEncima As Boolean
    Private WithEvents reloj As New Timer With {.Interval = 15}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        TopMost = True
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub SetBackgroundBitmap(ByVal image As Image, ByVal transparencyColor As Color)
        BackgroundImage = image
        TransparencyKey = transparencyColor
    End Sub

    ''' <summary>
    ''' Rises over timeToShow ms, stays timeToStay ms and goes over timeToHide ms.
    ''' </summary>
    Public Overloads Sub Show(ByVal title As String, ByVal content As String, ByVal timeToShow As Integer, ByVal timeToStay As Integer, ByVal timeToHide As Integer)
        titulo = title
        contenido = content
        tiempoMostrar = timeToShow
        tiempoQuedar = timeToStay
        tiempoOcultar = timeToHide
        CambiaEstado(Estados.Apareciendo)
        Coloca(0)
        ' Mono's Form.Show gives the form the focus, whatever ShowWithoutActivation says: it goes
        ' back to the control that had it.
        Dim foco As Control = If(ActiveForm Is Nothing, Nothing, ActiveForm.ActiveControl)
        MyBase.Show()
        If foco IsNot Nothing Then foco.Focus()
        reloj.Start()
        Invalidate()
    End Sub

    Private Sub CambiaEstado(ByVal nuevo As Estados)
        estado = nuevo
        inicioFase = Now
    End Sub

    ''' <summary>
    ''' Shows the given part (0 to 1) of the popup's height, its bottom on the working area's.
    ''' </summary>
    Private Sub Coloca(ByVal parte As Double)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim alto As Integer = Math.Max(1, CInt(BackgroundImage.Height * Math.Min(1, Math.Max(0, parte))))
        Bounds = New Rectangle(area.Right - BackgroundImage.Width, area.Bottom - alto, BackgroundImage.Width, alto)
    End Sub

    Private Sub reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles reloj.Tick
        Dim transcurrido As Double = (Now - inicioFase).TotalMilliseconds
        Dim encima As Boolean = Bounds.Contains(Control.MousePosition)
        If encima <> ratonEncima Then
            ratonEncima = encima
            Invalidate()
        End If
        Select Case estado
            Case Estados.Apareciendo
                Coloca(transcurrido / Math.Max(1, tiempoMostrar))
                If transcurrido >= tiempoMostrar Then CambiaEstado(Estados.Visible)
            Case Estados.Visible
                If transcurrido >= tiempoQuedar And Not (KeepVisibleOnMouseOver And ratonEncima) Then CambiaEstado(Estados.Desapareciendo)
            Case Estados.Desapareciendo
                If ReShowOnMouseOver And ratonEncima Then
                    Coloca(1)
                    CambiaEstado(Estados.Visible)
                ElseIf transcurrido >= tiempoOcultar Then
                    reloj.Stop()
                    Hide()
                Else
                    Coloca(1 - transcurrido / Math.Max(1, tiempoOcultar))
                End If
        End Select
    End Sub

    ''' <summary>The timer goes with the popup, for a popup that is closed never hides.</summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then reloj.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Using pincelTitulo As New SolidBrush(If(ratonEncima, HoverTitleColor, NormalTitleColor)), pincelTexto As New SolidBrush(NormalContentColor)
            e.Graphics.DrawString(titulo, NormalTitleFont, pincelTitulo, TitleRectangle)
            e.Graphics.DrawString(contenido, NormalContentFont, pincelTexto, TextRectangle)
        End Using
    End Sub
End Class
