Imports System.Collections.Concurrent
Imports InteropIsothermControl.GalraNix

''' <summary>
''' Jobs J1 to J5 through Form1. Each test puts back the selections it changes.
''' </summary>
Public Class FurnaceTests
    ''' <summary>
    ''' The data layer the form's controls read; Data(i) is the furnace at index i, and setting its
    ''' SelectedPieceID raises SelectedPieceChanged, which drives every control that follows that
    ''' furnace.
    ''' </summary>
    Private ReadOnly Data As IGetDataAccessLayer = FactoryProvider.GetDataProvider()
    Private ReadOnly DG As Color = Color.DimGray, R As Color = Color.OrangeRed, O As Color = Color.Orange, W As Color = Color.Wheat

    ' The grids as drawn, row by row: furnace index 0's Piece1 and Piece3, furnace index 1's Piece4 and Piece5.
    Private ReadOnly Furnace0Piece1 As Integer() = Argb(R, R, R, DG, R, R, R, R, R)
    ''' <summary>
    ''' Expected grids are ARGB values in the order Drawn samples them: the middle of each of three
    ''' columns of row 0, then rows 1 and 2.
    ''' </summary>
    Private ReadOnly Furnace0Piece3 As Integer() = Argb(O, W, O, R, R, W, O, W, O)
    Private ReadOnly Furnace1Piece4 As Integer() = Argb(R, O, R, O, W, O, R, O, R)
    Private ReadOnly Furnace1Piece5 As Integer() = Argb(DG, R, DG, R, O, R, DG, R, DG)

    <Fact>
    Public Sub StartShowsEachControlsFurnaceAndPiece()
        ' Program.Form is shared by every test, so this check relies on the others putting back
        ' the selections they change.
        With Program.Form
            Assert.Equal(Furnace0Piece1, Drawn(.InteropIsothermControl1))
            Assert.Equal("Piece1", .InteropSelectionControl1.ListBox1.SelectedItem)
            Assert.True(.InteropFurnaceSelector1.RadioButton1.Checked)
            Assert.Equal(Furnace1Piece4, Drawn(.InteropIsothermControl2))
            Assert.Equal("Piece4", .InteropSelectionControl2.ListBox1.SelectedItem)
        End With
    End Sub

    <Fact>
    Public Sub PickingAPieceRedrawsTheIsothermsOnThatFurnace()
        With Program.Form
            Try
                ' List 1 is on furnace index 0, so this pick must write Piece3 into that furnace
                ' and repaint isotherm 1.
                OnUi(Sub() .InteropSelectionControl1.ListBox1.SelectedItem = "Piece3")
                Assert.Equal("Piece3", Data(0).SelectedPieceID)
                Assert.Equal(Furnace0Piece3, Drawn(.InteropIsothermControl1))
                ' List 2 is on furnace index 1, so isotherm 2 repaints while isotherm 1 stays on
                ' furnace index 0's Piece3.
                OnUi(Sub() .InteropSelectionControl2.ListBox1.SelectedItem = "Piece2")
                Assert.Equal(Argb(W, W, W, W, W, W, W, W, W), Drawn(.InteropIsothermControl2))
                Assert.Equal(Furnace0Piece3, Drawn(.InteropIsothermControl1))

                ' An ID with no list item clears the list and is not overwritten by it.
                OnUi(Sub() Data(1).SelectedPieceID = "Piece9")
                Assert.Equal(-1, .InteropSelectionControl2.ListBox1.SelectedIndex)
                Assert.Equal("Piece9", Data(1).SelectedPieceID)
            Finally
                ' Setting SelectedPieceID directly raises SelectedPieceChanged, so lists and
                ' isotherms return to the start state the other tests expect.
                OnUi(Sub() Data(0).SelectedPieceID = "Piece1")
                OnUi(Sub() Data(1).SelectedPieceID = "Piece4")
            End Try
        End With
    End Sub

    <Fact>
    Public Sub PickingAFurnaceMovesOnlyTheControlsThatFollowIt()
        With Program.Form
            Try
                ' RadioButton2 is furnace index 1; isotherm 1 and list 1 follow the selected
                ' furnace and show its selected piece, Piece4.
                OnUi(Sub() .InteropFurnaceSelector1.RadioButton2.Checked = True)
                Assert.Equal(1, Data.SelectedFurnaceIndex)
                Assert.Equal(Furnace1Piece4, Drawn(.InteropIsothermControl1))
                Assert.Equal("Piece4", .InteropSelectionControl1.ListBox1.SelectedItem)

                ' List 1 now writes furnace index 1's selection, so isotherm 2 and list 2, fixed
                ' to that furnace, follow the pick too.
                OnUi(Sub() .InteropSelectionControl1.ListBox1.SelectedItem = "Piece5")
                Assert.Equal(Furnace1Piece5, Drawn(.InteropIsothermControl1))
                Assert.Equal(Furnace1Piece5, Drawn(.InteropIsothermControl2))
                Assert.Equal("Piece5", .InteropSelectionControl2.ListBox1.SelectedItem)

                ' Back on furnace index 0; the controls fixed to furnace index 1 stay on it.
                OnUi(Sub() .InteropFurnaceSelector1.RadioButton1.Checked = True)
                Assert.Equal(Furnace0Piece1, Drawn(.InteropIsothermControl1))
                Assert.Equal("Piece1", .InteropSelectionControl1.ListBox1.SelectedItem)
                Assert.Equal(Furnace1Piece5, Drawn(.InteropIsothermControl2))
                Assert.Equal("Piece5", .InteropSelectionControl2.ListBox1.SelectedItem)
            Finally
                ' Puts back furnace index 0, then Piece4 on furnace index 1 to undo the Piece5
                ' pick.
                OnUi(Sub() .InteropFurnaceSelector1.RadioButton1.Checked = True)
                OnUi(Sub() Data(1).SelectedPieceID = "Piece4")
            End Try
        End With
    End Sub

    <Fact>
    Public Sub TimerRepaintsOnlyTheIsothermsShowingTheUpdatedFurnace()
        ' Index 0 of painted is isotherm 1, on furnace index 0; index 1 is isotherm 2, on furnace
        ' index 1.
        Dim isotherms() As Control = {Program.Form.InteropIsothermControl1, Program.Form.InteropIsothermControl2}
        Dim painted(1) As Boolean, offUiThread As Boolean
        Dim ticks As New BlockingCollection(Of Boolean())
        Dim onPaint As PaintEventHandler = Sub(sender, e)
                                               painted(Array.IndexOf(isotherms, sender)) = True
                                               ' InvokeRequired is true only for a paint off the
                                               ' controls' UI thread, and one such paint keeps
                                               ' offUiThread true.
                                               offUiThread = offUiThread OrElse CType(sender, Control).InvokeRequired
                                           End Sub
        ' Runs on the timer's thread after the controls' own handlers have repainted through Invoke.
        Dim onTick As IGetDataAccessLayer.DataUpdatedEventHandler = Sub(furnace)
                                                                         ' Records the updated furnace and the isotherms
                                                                         ' painted since the last tick, then clears painted
                                                                         ' for the next tick.
                                                                         ticks.Add({furnace = 0, painted(0), painted(1)})
                                                                         painted = New Boolean(1) {}
                                                                     End Sub
        For Each isotherm In isotherms
            AddHandler isotherm.Paint, onPaint
        Next
        AddHandler Data.DataUpdated, onTick
        Try
            Dim furnacesSeen As New HashSet(Of Boolean)
            For tick As Integer = 1 To 2
                Dim seen() As Boolean = Nothing
                ' A tick for furnace index 0 must read {True, True, False}, and a tick for furnace
                ' index 1 must read {False, False, True}.
                Assert.True(ticks.TryTake(seen, TimeSpan.FromSeconds(30)), "no DataUpdated from the timer")
                ' Isotherm 1 shows furnace index 0, isotherm 2 furnace index 1.
                Assert.Equal({seen(0), seen(0), Not seen(0)}, seen)
                ' The first element tells the furnaces apart, so a count of 2 means the two ticks
                ' covered both.
                furnacesSeen.Add(seen(0))
            Next
            Assert.Equal(2, furnacesSeen.Count)
            Assert.False(offUiThread)
        Finally
            RemoveHandler Data.DataUpdated, onTick
            For Each isotherm In isotherms
                RemoveHandler isotherm.Paint, onPaint
            Next
        End Try
    End Sub

    <Fact>
    Public Sub IsothermsDrawTemperatureBandsColumnFirstAndGreyForAMissingPiece()
        ' Piece1's grid is swapped in place while isotherm 1 draws it, and the Finally block puts
        ' it back.
        Dim piece As BasePiece = Data(0).Contents("Piece1")
        Dim grid As Double(,) = piece.IsothermTemperatures
        With Program.Form
            Try
                ' Column c holds the temperature just under the bound of band c, then the bound.
                piece.IsothermTemperatures = New Double(,) {{199, 200}, {524, 525}, {1122, 1123}, {1424, 1425}, _
                    {1724, 1725}, {2024, 2025}, {2324, 2325}, {2624, 2625}}
                ' bands(k) is the colour the test expects for band k, from DimGray below 200 up to
                ' LightSteelBlue.
                Dim bands() As Color = {DG, R, Color.DarkOrange, O, W, Color.PapayaWhip, Color.AliceBlue, _
                                        Color.Lavender, Color.LightSteelBlue}
                ' On an 8 by 2 sample, row 0 takes each column's first value, 199 to 2624, and
                ' must show bands 0 to 7; row 1 takes the bounds, 200 to 2625, and must show bands
                ' 1 to 8.
                Assert.Equal(Argb(bands.Take(8).Concat(bands.Skip(1)).ToArray()), Drawn(.InteropIsothermControl1, 8, 2))
            Finally
                piece.IsothermTemperatures = grid
            End Try
            Try
                OnUi(Sub()
                         ' In Fixed mode the isotherm draws SelectedPiece; Piece9 names no piece
                         ' in the furnace, so it must be drawn grey.
                         .InteropIsothermControl2.PieceSelectionUpdateMethod = UpdateMethod.Fixed
                         .InteropIsothermControl2.SelectedPiece = "Piece9"
                     End Sub)
                ' Twelve samples on a 3 by 4 grid check that the grey covers the whole control.
                Assert.Equal(Enumerable.Repeat(DG.ToArgb(), 12), Drawn(.InteropIsothermControl2, 3, 4))
            Finally
                OnUi(Sub()
                         .InteropIsothermControl2.PieceSelectionUpdateMethod = UpdateMethod.Selected
                         .InteropIsothermControl2.SelectedPiece = Nothing
                     End Sub)
            End Try
        End With
    End Sub
End Class
