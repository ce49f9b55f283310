''' <summary>
''' The chip lookup's results popup: the registry's page for the chip, the chip as its title. It
''' stays until it is clicked.
''' </summary>
Public Class NotificadorResultados
    Inherits TaskBarNotifier

    Private chip As String

    Public Sub New(ByVal chip As String)
        Me.chip = chip
    End Sub

    Public Overloads Sub Show(ByVal url As String, ByVal timeToShow As Integer, ByVal timeToHide As Integer)
        Dim texto As String
        Using cliente As New Net.WebClient
            cliente.Encoding = System.Text.Encoding.UTF8
            texto = cliente.DownloadString(url)
        End Using
        MyBase.Show(chip, texto, timeToShow, Integer.MaxValue, timeToHide)
    End Sub

    Private Sub NotificadorResultados_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        Close()
    End Sub
End Class
