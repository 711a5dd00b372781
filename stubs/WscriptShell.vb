' Stand-in for Windows Script Host's shell object, which CreateObject("Wscript.Shell") finds here
' by its ProgId: RegRead and RegWrite hand on to Microsoft.Win32.Registry, which Mono keeps on disk.

<ProgId("Wscript.Shell")>
Public Class WscriptShell

    ' Throws when the key or the value is missing.
    Public Function RegRead(ByVal Name As String) As Object
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath(Name), False)
        If Key Is Nothing Then Throw New ArgumentException("Unable to open registry key " & Name)
        Using Key
            Dim Value As Object = Key.GetValue(ValueName(Name))
            If Value Is Nothing Then Throw New ArgumentException("Unable to open registry key " & Name)
            Return Value
        End Using
    End Function

    ' Creates the key as needed and stores the value as a string (REG_SZ).
    Public Sub RegWrite(ByVal Name As String, ByVal Value As Object, Optional ByVal Type As String = "REG_SZ")
        Using Key As RegistryKey = Registry.LocalMachine.CreateSubKey(KeyPath(Name))
            Key.SetValue(ValueName(Name), CStr(Value))
        End Using
    End Sub

    ' "HKLM\A\B\C" gives the key "A\B" under Registry.LocalMachine and the value's name "C".
    Private Function KeyPath(ByVal Name As String) As String
        If Not Name.StartsWith("HKLM\", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Only HKLM is served: " & Name)
        Return Name.Substring(5, Name.LastIndexOf("\"c) - 5)
    End Function

    Private Function ValueName(ByVal Name As String) As String
        Return Name.Substring(Name.LastIndexOf("\"c) + 1)
    End Function

End Class
