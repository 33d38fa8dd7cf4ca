''' <summary>
''' Reads and writes the program's own settings under the current user's Software\HvPvM key. A path
''' such as "HART\Com Port" names a key, and a value key keeps its number as the key's default
''' value, so one path form serves every member.
''' </summary>
Public Class CHvPvMRegistry
    Private Const HVPVM_REGISTRY_ROOT As String = "Software\HvPvM\"

    Public Function KeyExists(ByVal path As String) As Boolean
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(HVPVM_REGISTRY_ROOT & path)
            KeyExists = key IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Creates the key with 0 as its value, so a value key reads as 0 until it is changed.
    ''' </summary>
    Public Sub CreateRegistryKey(ByVal path As String)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(HVPVM_REGISTRY_ROOT & path)
            key.SetValue("", 0)
        End Using
    End Sub

    Public Function ValueExists(ByVal path As String) As Boolean
        ValueExists = ReadValue(path) IsNot Nothing
    End Function

    Public Function ReadNumericValueKey(ByVal path As String) As Integer
        ReadNumericValueKey = CInt(ReadValue(path))
    End Function

    Private Function ReadValue(ByVal path As String) As Object
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(HVPVM_REGISTRY_ROOT & path)
            If key IsNot Nothing Then ReadValue = key.GetValue("")
        End Using
    End Function

End Class
