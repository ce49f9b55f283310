''' <summary>
''' The About popup: the program's name, version and copyright, from My.Application.Info.
''' </summary>
Public Class AcercaDe
    Inherits TaskBarNotifier

    Public Overloads Sub Show(ByVal timeToShow As Integer, ByVal timeToStay As Integer, ByVal timeToHide As Integer)
        With My.Application.Info
            MyBase.Show(.ProductName & " " & .Version.ToString(2), .Copyright, timeToShow, timeToStay, timeToHide)
        End With
    End Sub
End Class
