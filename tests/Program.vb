Imports System.Threading
Imports InteropIsothermControl
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as it runs: one Form1 on its own UI thread, shared by every test, which runs its
''' steps on that thread through OnUi.
''' </summary>
Public Module Program
    Public ReadOnly Form As Form1 = Start()

    Private Function Start() As Form1
        Dim shown As New ManualResetEventSlim
        Dim started As Form1 = Nothing
        Dim ui As New Thread(Sub()
                                 started = New Form1
                                 started.Show()
                                 shown.Set()
                                 Application.Run(started)
                             End Sub)
        ui.IsBackground = True
        ui.Start()
        shown.Wait()
        Return started
    End Function

    Public Sub OnUi(ByVal steps As Action)
        Form.Invoke(steps)
    End Sub

    ''' <summary>
    ''' The colour drawn in the middle of each cell of a grid, row by row, as ARGB values.
    ''' </summary>
    Public Function Drawn(ByVal control As Control, Optional ByVal columns As Integer = 3, _
                          Optional ByVal rows As Integer = 3) As Integer()
        Dim cells(columns * rows - 1) As Integer
        OnUi(Sub()
                 Using image As New Bitmap(control.Width, control.Height)
                     control.DrawToBitmap(image, New Rectangle(Point.Empty, image.Size))
                     For i As Integer = 0 To cells.Length - 1
                         cells(i) = image.GetPixel((2 * (i Mod columns) + 1) * image.Width \ (2 * columns), _
                                                   (2 * (i \ columns) + 1) * image.Height \ (2 * rows)).ToArgb()
                     Next
                 End Using
             End Sub)
        Return cells
    End Function

    Public Function Argb(ParamArray colors() As Color) As Integer()
        Return colors.Select(Function(c) c.ToArgb()).ToArray()
    End Function
End Module
