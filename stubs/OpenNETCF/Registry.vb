' Stand-in for OpenNETCF.Win32.Registry: hands on to Microsoft.Win32.Registry (kept in files under Mono).
Namespace OpenNETCF.Win32
    Public Class Registry
        Public Shared ReadOnly CurrentUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Public Shared ReadOnly LocalMachine As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
    End Class
End Namespace
