Imports System.Runtime.InteropServices

Namespace GalraNix
''' <summary>
''' Job pieces take no fields from the job data bytes either.
''' </summary>
Public Class JobPiece
    Inherits BasePiece
    ' Fill the data members from the input
    Protected Overrides Sub ParseJobData(ByVal data() As Byte, _
                ByVal offset As Integer)
        ' Do nothing here
    End Sub
End Class
End Namespace
