''' <summary>
''' Lectura y escritura de settings.ini: secciones [Seccion] con líneas clave=valor. Las
''' secciones y las claves se comparan sin distinguir mayúsculas.
''' </summary>
Module INI

    ''' <summary>
    ''' Gives the key's value, or DefaultValue where the file, the section or the key is missing.
    ''' </summary>
    Public Function INIRead(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As String
        If Not IO.File.Exists(INIPath) Then Return DefaultValue
        Dim lineas() As String = IO.File.ReadAllLines(INIPath)
        Dim i As Integer = BuscaClave(lineas, SectionName, KeyName, Nothing)
        If i < 0 Then Return DefaultValue
        Return lineas(i).Substring(lineas(i).IndexOf("=") + 1).Trim
    End Function

    ''' <summary>
    ''' Replaces the key's value, or adds the key (and its section, and the file) where missing.
    ''' The other lines of the file stay as they were.
    ''' </summary>
    Public Sub INIWrite(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String, ByVal TheValue As String)
        Dim lineas As New List(Of String)
        If IO.File.Exists(INIPath) Then lineas.AddRange(IO.File.ReadAllLines(INIPath))
        Dim finSeccion As Integer
        Dim i As Integer = BuscaClave(lineas.ToArray, SectionName, KeyName, finSeccion)
        If i >= 0 Then
            lineas(i) = KeyName & "=" & TheValue
        ElseIf finSeccion >= 0 Then
            lineas.Insert(finSeccion, KeyName & "=" & TheValue)
        Else
            lineas.Add("[" & SectionName & "]")
            lineas.Add(KeyName & "=" & TheValue)
        End If
        IO.File.WriteAllLines(INIPath, lineas.ToArray)
    End Sub

    ''' <summary>
    ''' Index of the key's line in the section, or -1. finSeccion is where a new key of the section
    ''' goes (after its last key), or -1 where the section is missing.
    ''' </summary>
    Private Function BuscaClave(ByVal lineas() As String, ByVal SectionName As String, ByVal KeyName As String, ByRef finSeccion As Integer) As Integer
        Dim enSeccion As Boolean = False
        finSeccion = -1
        For i As Integer = 0 To lineas.Length - 1
            Dim linea As String = lineas(i).Trim
            If linea.StartsWith("[") And linea.EndsWith("]") Then
                enSeccion = String.Equals(linea.Substring(1, linea.Length - 2).Trim, SectionName, StringComparison.OrdinalIgnoreCase)
            ElseIf enSeccion And linea.Contains("=") Then
                finSeccion = i + 1
                If String.Equals(linea.Substring(0, linea.IndexOf("=")).Trim, KeyName, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
            If enSeccion And finSeccion < 0 Then finSeccion = i + 1
        Next
        Return -1
    End Function
End Module
