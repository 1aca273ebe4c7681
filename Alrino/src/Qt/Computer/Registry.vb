Imports Microsoft.Win32

Namespace Qt.Computer
''' <summary>
''' Reads values under HKEY_LOCAL_MACHINE in the 64-bit or the 32-bit view of the registry.
''' </summary>
Public Class Registry
    Public Shared Function Get64BitRegistryValue(KeyPath As String, ValueName As String) As Object
        Return GetRegistryValue(RegistryView.Registry64, KeyPath, ValueName)
    End Function

    Public Shared Function Get32BitRegistryValue(KeyPath As String, ValueName As String) As Object
        Return GetRegistryValue(RegistryView.Registry32, KeyPath, ValueName)
    End Function

    ''' <summary>Nothing where the key or the value is absent.</summary>
    Private Shared Function GetRegistryValue(View As RegistryView, KeyPath As String, ValueName As String) As Object
        Using BaseKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, View)
            Using Key = BaseKey.OpenSubKey(KeyPath)
                If Key Is Nothing Then Return Nothing
                Return Key.GetValue(ValueName)
            End Using
        End Using
    End Function
End Class
End Namespace
