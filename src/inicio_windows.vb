''' <summary>
''' Start with Windows: the program's value under the current user's Run key.
''' </summary>
Module inicio_windows
    Public Const ClaveRun As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>
    ''' True adds the value, pointing at the program's exe; False removes it.
    ''' </summary>
    Public Sub start_Up(ByVal activar As Boolean)
        Using clave As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ClaveRun)
            If activar Then
                clave.SetValue(My.Application.Info.AssemblyName, """" & Reflection.Assembly.GetExecutingAssembly().Location & """")
            Else
                clave.DeleteValue(My.Application.Info.AssemblyName, False)
            End If
        End Using
    End Sub
End Module
