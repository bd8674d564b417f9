Imports ExampleHost

''' <summary>
''' Job J9: the older piece list and isotherm, as the example host holds them.
''' </summary>
Public Class ExampleHostTests
    <Fact>
    Public Sub PickingAPieceRedrawsTheOlderIsotherm()
        Dim R As Color = Color.OrangeRed, O As Color = Color.Orange, W As Color = Color.Wheat
        Dim piece3 As Integer() = Argb(O, W, O, R, W, W, O, W, O)
        Dim host As HostForm = Nothing
        OnUi(Sub()
                 host = New HostForm
                 host.Show()
             End Sub)
        Try
            Assert.Equal(Argb(W, W, W, W, Color.PapayaWhip, W, W, W, W), Drawn(host.Isotherm))
            OnUi(Sub() host.PieceList.ListBox1.SelectedItem = "Piece2")
            Assert.Equal(Argb(R, O, R, O, W, O, R, O, R), Drawn(host.Isotherm))
            OnUi(Sub() host.PieceList.PieceID = "Piece3")
            Assert.Equal(piece3, Drawn(host.Isotherm))
            OnUi(Sub() host.PieceList.PieceID = "Piece9")
            Assert.Equal("Piece3", host.PieceList.PieceID)
            Assert.Equal(piece3, Drawn(host.Isotherm))

            ' The isotherm's own PieceId is stored and repaints; the grid still follows the list.
            Dim paints As Integer
            AddHandler host.Isotherm.Paint, Sub() paints += 1
            OnUi(Sub() host.Isotherm.PieceId = "Piece1")
            Assert.Equal("Piece1", host.Isotherm.PieceId)
            Assert.Equal(1, paints)
        Finally
            OnUi(Sub() host.Dispose())
        End Try
    End Sub
End Class
