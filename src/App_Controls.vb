''' <summary>
''' Two Panel subclasses build their child controls in their constructors. The logo panel fills its
''' 180-by-59 area with a white label showing a fixed image. The other stacks a caption label and a
''' hidden wait animation above a digits-only text box; Enter in that box raises InicioDeBusqueda,
''' and two public methods show or hide the animation.
''' </summary>
Public Class PanelLogo
    Inherits Panel
    Friend WithEvents txt As New TextBox
    Friend WithEvents lbl As New Label
    Friend WithEvents lblTEXTO As New Label
    Public Sub New()
        Me.Height = 59
        Me.Width = 180
        Me.BackColor = Color.Transparent
        lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom
        lbl.Image = My.Resources.Logo
        lbl.TextAlign = ContentAlignment.MiddleCenter
        lbl.Size = New Size(180, Me.Height)
        lbl.Location = New Point(0, 0)
        lbl.Parent = Me
        lbl.BackColor = Color.White
    End Sub
End Class
Public Class ControlPanel
    Inherits Panel
    Friend WithEvents txt As New TextBox
    Friend WithEvents lbl As New Label
    Friend WithEvents img As New PictureBox
    Public Sub New(ByVal Etiqueta As String)
        Me.Height = 40
        Me.Width = 150
        Me.BackColor = Color.Transparent

        lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom
        lbl.Text = Etiqueta
        lbl.TextAlign = ContentAlignment.MiddleLeft
        lbl.Size = New Size(130, 18)
        lbl.Location = New Point(0, 0)
        lbl.Parent = Me
        img.Size = New Size(20, 18)
        img.Location = New Point(130, 0)
        img.Parent = Me
        img.Image = My.Resources.GifEspera
        ' Stays hidden until MostrarGifEspera is called.
        img.Visible = False

        txt.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txt.Location = New Point(0, 21)
        ' 150 minus a left of 0 gives 150, so the box spans the panel and then stretches with it
        ' through its right anchor.
        txt.Width = Me.Width - txt.Left
        txt.MaxLength = 23
        txt.Parent = Me
        ' The label is anchored to the bottom and grows if the panel gets taller, so the text box
        ' is kept in front of it.
        txt.BringToFront()
        lbl.SendToBack()

        AddHandler txt.KeyPress, AddressOf txt_KeyPress


    End Sub
    Private Sub txt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Only digits, Enter (13) and Backspace (8) get through; any other key is swallowed by
        ' replacing it with ChrW(0).
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(8) Then
            If e.KeyChar = ChrW(13) Then
                ' Fires even when the box is empty, since the text is not checked here.
                RaiseEvent InicioDeBusqueda()
            End If
        Else
            e.KeyChar = ChrW(0)
        End If
    End Sub
    Public Sub OcultarGifEspera()
        img.Visible = False

    End Sub
    Public Sub MostrarGifEspera()
        img.Visible = True
    End Sub
    Event InicioDeBusqueda()

End Class
