' The registry values that the licence check keeps, through the Microsoft.Win32 registry classes.
Module Registry

  Public Enum Hives
    HKEY_LOCAL_MACHINE = Microsoft.Win32.RegistryHive.LocalMachine
  End Enum

  Public Enum InTypes
    ValString = Microsoft.Win32.RegistryValueKind.String
  End Enum

  ' Returns the value as a string, or "" where the key or the value is missing.
  Public Function ReadRegistry(ByVal hive As Hives, ByVal keyPath As String, ByVal valueName As String) As String
    Using key As Microsoft.Win32.RegistryKey = OpenHive(hive).OpenSubKey(keyPath.TrimEnd("\"c))
      If key Is Nothing Then Return ""
      Return CStr(key.GetValue(valueName, ""))
    End Using
  End Function

  ' Creates the key where it is missing.
  Public Sub WriteRegistry(ByVal hive As Hives, ByVal keyPath As String, ByVal valueName As String, ByVal valueType As InTypes, ByVal value As Object)
    Using key As Microsoft.Win32.RegistryKey = OpenHive(hive).CreateSubKey(keyPath.TrimEnd("\"c))
      key.SetValue(valueName, value, CType(valueType, Microsoft.Win32.RegistryValueKind))
    End Using
  End Sub

  Private Function OpenHive(ByVal hive As Hives) As Microsoft.Win32.RegistryKey
    Return Microsoft.Win32.RegistryKey.OpenBaseKey(CType(hive, Microsoft.Win32.RegistryHive), Microsoft.Win32.RegistryView.Default)
  End Function

End Module
