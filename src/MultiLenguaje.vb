''' <summary>
''' Textos del programa en la cultura pedida, tomados de My Project/Resources.*.resx. Donde la
''' cultura no tiene un texto, queda el español de Resources.resx.
''' </summary>
Public Class MultiLenguaje
    Private Cultura As Globalization.CultureInfo

    Public Sub New(ByVal Cult As String)
        Cultura = New Globalization.CultureInfo(Cult)
    End Sub

    Public Function GetString(ByVal key As String) As String
        Return My.Resources.ResourceManager.GetString(key, Cultura)
    End Function
End Class
