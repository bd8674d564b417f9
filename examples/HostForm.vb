''' <summary>
''' Example host for the older single-furnace controls: a piece list and the isotherm that draws
''' the piece picked in it, placed as an ActiveX host's form would place them.
''' </summary>
Public Class HostForm
    Inherits Form

    Friend ReadOnly PieceList As New InteropIsothermControl.InteropSelectionControl
    Friend ReadOnly Isotherm As New InteropIsothermControl.CoreFurnace.InteropIsothermControl

    Public Sub New()
        PieceList.Location = New Point(12, 12)
        Isotherm.Location = New Point(170, 12)
        Isotherm.Size = New Size(150, 150)
        Controls.Add(PieceList)
        Controls.Add(Isotherm)
        ClientSize = New Size(332, 174)
        Text = "Example host"
    End Sub
End Class
