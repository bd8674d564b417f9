Namespace GalraNix
''' <summary>
''' A piece in a furnace and its grid of temperatures.
''' </summary>
Public MustInherit Class BasePiece
    Public Property IsothermTemperatures() As Double(,)

    ' Fill the data members from the job data
    Protected MustOverride Sub ParseJobData(ByVal data() As Byte, _
                ByVal offset As Integer)
End Class
End Namespace
