' Furnace subclass whose job-data parsing override leaves the given bytes unread.
Imports System.Runtime.InteropServices

Namespace GalraNix
Public Class JobFurnace
    Inherits BaseFurnace
    Protected Overrides Sub ParseJobData(ByVal data() As Byte, _
                ByVal offset As Integer)
        'Do nothing here
    End Sub
End Class
End Namespace
