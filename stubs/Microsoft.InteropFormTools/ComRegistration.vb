' Stand-in for the ComRegistration module of the Microsoft.InteropFormTools assembly, which no
' package registry serves. It writes the registry entries that mark a registered class as an
' ActiveX control; regasm writes the rest of the class's CLSID key.
Imports Microsoft.Win32

Public Module ComRegistration

    ' OLEMISC_RECOMPOSEONRESIZE, INSIDEOUT, ACTIVATEWHENVISIBLE and SETCLIENTSITEFIRST.
    Private Const MiscStatus As Integer = &H1 Or &H80 Or &H100 Or &H20000

    Private Function ClassKeyName(ByVal t As Type) As String
        Return "CLSID\{" & t.GUID.ToString().ToUpperInvariant() & "}"
    End Function

    Public Sub RegisterControl(ByVal t As Type)
        Using classKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClassKeyName(t))
            classKey.CreateSubKey("Control").Close()
            Using statusKey As RegistryKey = classKey.CreateSubKey("MiscStatus")
                statusKey.SetValue("", MiscStatus.ToString())
            End Using
        End Using
    End Sub

    Public Sub UnregisterControl(ByVal t As Type)
        Using classKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClassKeyName(t), True)
            If classKey IsNot Nothing Then
                classKey.DeleteSubKey("Control", False)
                classKey.DeleteSubKey("MiscStatus", False)
            End If
        End Using
    End Sub

End Module
