Imports Microsoft.Win32
Imports System.Runtime.InteropServices

''' <summary>
''' Adds to the COM registration of a class the keys that make COM hosts list and site it as an
''' ActiveX control, and removes them again.
''' </summary>
Friend Class ComRegistration

    Public Shared Sub RegisterControl(ByVal t As Type)
        Using k As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & t.GUID.ToString("B"))
            k.CreateSubKey("Control").Close()
            ' OLEMISC: set client site first, activate when visible, inside-out, recompose on resize.
            k.CreateSubKey("MiscStatus").SetValue("", "131457")
            k.CreateSubKey("TypeLib").SetValue("", Marshal.GetTypeLibGuidForAssembly(t.Assembly).ToString("B"))
            k.CreateSubKey("Version").SetValue("", t.Assembly.GetName().Version.ToString(2))
        End Using
    End Sub

    Public Shared Sub UnregisterControl(ByVal t As Type)
        Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & t.GUID.ToString("B"), True)
            If k Is Nothing Then Return
            For Each name As String In New String() {"Control", "MiscStatus", "TypeLib", "Version"}
                k.DeleteSubKey(name, False)
            Next
        End Using
    End Sub

End Class
