#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region ' Option Statements

#Region " Imports "

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports InteropIsothermControl.GalraNix

#End Region ' Imports

Namespace GalraNix
#Region " COM Visible UserControl "

<ComClass(InteropIsothermControl.ClassId, InteropIsothermControl.InterfaceId, InteropIsothermControl.EventsId)> _
Public Class InteropIsothermControl

#Region " Component Interop GUIDs "

    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    ' These are intended for advanced users only.
    ' The interface of the class. Used with the Class Property
    Public Const ClassId As String = "67170f02-af30-4043-b894-dd68c92602bb"
    'Public interface associated with class
    Public Const InterfaceId As String = "0b83ec97-7dc7-4f7f-9d68-4333946f0f6d"
    'Events interface
    Public Const EventsId As String = "c0f24ac6-90c5-4080-aac2-4b1e8bdd0a98"

#End Region ' Component Interop GUIDs

    ' The plot images or raster curves to display
    Private myBitmap As Bitmap

    Private WithEvents DataProvider As IGetDataAccessLayer

#Region " COM Registration Function "

    <ComRegisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region ' COM Registration Function

#Region " Control Members "

    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    Public Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then
                MsgBox("Setting the background image of an Interop " _
                    & "UserControl is not supported, please use a PictureBox instead.", _
                    MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    ' The plot index 
    Private m_SelectedFurnace As Integer

    <Description("The index of the furnace, this value is overridden if the update method is set to Selected."), Category("Data")> _
    Public Property SelectedFurnace() As Integer
        Get
            Return m_SelectedFurnace
        End Get
        Set(ByVal value As Integer)

            ' The handler must come off the furnace still held in m_SelectedFurnace before the
            ' field changes, then go on the new one, so SelectedPieceChanged listens to one
            ' furnace only. Both lookups need a valid index into Furnace.
            RemoveHandler DataProvider.Item(m_SelectedFurnace).SelectedPieceChanged, AddressOf SelectedPieceChanged

            ' With the Selected method the passed value is ignored and the provider's current
            ' index is used, so reading the property back can differ from what was set.
            If FurnaceSelectionUpdateMethod = UpdateMethod.Fixed Then
                m_SelectedFurnace = value
            Else
                m_SelectedFurnace = DataProvider.SelectedFurnaceIndex
            End If

            AddHandler DataProvider.Item(m_SelectedFurnace).SelectedPieceChanged, AddressOf SelectedPieceChanged

        End Set
    End Property

    Private m_FurnaceSelectionUpdateMethod As UpdateMethod
    <Category("Data"), Description("Binds the furnace selection to the selected furnace.")> _
    Public Property FurnaceSelectionUpdateMethod() As UpdateMethod
        Get
            Return m_FurnaceSelectionUpdateMethod
        End Get
        Set(ByVal value As UpdateMethod)
            m_FurnaceSelectionUpdateMethod = value
        End Set
    End Property

    Private m_SelectedPiece As String
    <Description("The Piece ID, this value is overridden if the update method is set to Selected."), Category("Data")> _
    Public Property SelectedPiece() As String
        Get
            Return m_SelectedPiece
        End Get
        Set(ByVal value As String)

            ' The Selected path reads from the furnace in SelectedFurnace, so that property must
            ' be set first.
            If PieceSelectionUpdateMethod = UpdateMethod.Fixed Then
                m_SelectedPiece = value
            Else
                m_SelectedPiece = DataProvider.Item(SelectedFurnace).SelectedPieceID
            End If

        End Set
    End Property

    Private m_PieceSelectionUpdateMethod As UpdateMethod
    <Category("Data"), _
    Description("Binds the piece selection to the selected piece for the given furnace.")> _
    Public Property PieceSelectionUpdateMethod() As UpdateMethod
        Get
            Return m_PieceSelectionUpdateMethod
        End Get
        Set(ByVal value As UpdateMethod)
            m_PieceSelectionUpdateMethod = value
        End Set
    End Property

    'InteropIsothermControl refresh method
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    'UserControl detects lost focus
    Private Sub UserControl_LostFocus(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Me.LostFocus

        ActiveXControlHelpers.HandleFocus(Me)

    End Sub

    Public Sub New()

        MyBase.New()

        ' Initialize the bitmap
        myBitmap = Nothing

        ' Initialize the data provider
        DataProvider = FactoryProvider.GetDataProvider()

        InitializeComponent()

        ' Order matters: SelectedFurnace attaches the piece handler and must be set before
        ' SelectedPiece, which reads from that furnace.
        SelectedFurnace = DataProvider.SelectedFurnaceIndex

        SelectedPiece = DataProvider.Item(SelectedFurnace).SelectedPieceID

        'Note: OnCreateControl is not raised on the user control when using the
        'ActiveX Interop and is up to the developer to call it, but, you 
        'should consider calling this in the 
        'constructor or from your control's Paint event (if it doesn't have one
        'make sure you call e.Graphics.Clear to clear the control's
        'background) to make sure it is called.
        MyBase.OnCreateControl()

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)

        'Note: OnEnter is not raised on the user control when using the
        'ActiveX Interop (since the container is really the parent form
        'and the form is already "entered") but you should consider 
        'Calling Update() from your OnEnter event 
        'to make sure it is called.
        If m.Msg = &H7 Then

            ' WM_SETFOCUS: the host never raises Enter for this control, so it is raised here.
            MyBase.OnEnter(New System.EventArgs())

            'Note: OnValidating and OnValidated are not 
            'raised on the user control when using the
            'ActiveX Interop and should not be called.

        ElseIf (m.Msg = &H210 AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204)) Then
            'Note: WParam == MouseDown/Up 

            If Not MyBase.ContainsFocus Then
                ' WM_PARENTNOTIFY for a left or right button press on a child: raises Enter when
                ' focus comes from outside the control.
                MyBase.OnEnter(New System.EventArgs())
            End If

        ElseIf m.Msg = &H2 Then

            ' WM_DESTROY: the guard keeps Dispose from running again while the control is already
            ' being disposed.
            If Not (Me.IsDisposed OrElse Me.Disposing) Then
                Dispose()
            End If

        End If

        MyBase.WndProc(m)

    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles MyBase.ControlAdded

        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)

    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, _
        ByVal e As EventArgs)

        ' Focus moving between children of this control does not count as leaving it.
        If MyBase.ContainsFocus Then
            Return
        End If
        MyBase.OnLeave(e)
        If MyBase.CausesValidation Then
            Dim args As New CancelEventArgs()
            MyBase.OnValidating(args)
            If args.Cancel AndAlso ActiveControl IsNot Nothing Then
                ActiveControl.Focus()
            Else
                MyBase.OnValidated(e)
            End If
        End If

    End Sub

#End Region ' Control Members

#Region " Control Logic "

    ''' <summary>
    ''' Create colors based on black body radiation color temperature.
    ''' </summary>
    ''' <param name="Temperature">Temperature represented as a color.</param>
    ''' <returns>Color that represents the explicit temperature value.</returns>
    Private Function BlackBodyRadiance(ByVal Temperature As Double) As Color

        ' Bands are checked in ascending order and each bound is exclusive, so 1123 gives Orange,
        ' not DarkOrange. Reordering the cases changes the mapping.
        Select Case Temperature

            Case Is < 200
                Return Color.DimGray

            Case Is < 525
                Return Color.OrangeRed

            Case Is < 1123
                Return Color.DarkOrange

            Case Is < 1425
                Return Color.Orange 'An overexposed tungsten lamp

            Case Is < 1725
                Return Color.Wheat  'A tungsten lamp

            Case Is < 2025
                Return Color.PapayaWhip 'A 500W halogen lamp

            Case Is < 2325
                Return Color.AliceBlue  'A direct summer sunlight

            Case Is < 2625
                Return Color.Lavender

        End Select

        ' Reached for 2625 and above, and for NaN, since every comparison with NaN is false.
        Return Color.LightSteelBlue

    End Function

    ''' <summary>
    ''' Renders the data into an InteropIsothermControl control.
    ''' </summary>
    Private Sub InteropIsothermControl_Paint(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        'Store the isothermal temperature array
        Dim t(,) As Double

        ' Any exception during the lookup falls back to an all-zero grid, drawn as a 3 by 4
        ' DimGray image, so a missing furnace or piece draws grey instead of throwing here.
        Try
            t = DataProvider.Item(SelectedFurnace).Contents(SelectedPiece).IsothermTemperatures
        Catch ex As Exception
            t = New Double(2, 3) {{0, 0, 0, 0}, _
                            {0, 0, 0, 0}, _
                            {0, 0, 0, 0}}
        End Try

        ' Dimension the bitmap according to the 
        ' temperature grid, set the resolution to
        ' (1, 1) with 100% scale; the last paint's bitmap is released first
        If myBitmap IsNot Nothing Then myBitmap.Dispose()
        myBitmap = New Bitmap(t.GetUpperBound(0) + 1, t.GetUpperBound(1) + 1)

        ' Loop through the pixels to create the bitmap
        ' based on the algorithm of transforming the 
        ' temperature (k) value to a system color based on
        ' the black body radiation (approximately) and then
        ' specify the color to the bitmap pixel.
        For x As Integer = 0 To myBitmap.Width - 1
            For y As Integer = 0 To myBitmap.Height - 1
                ' The first array dimension is the x (column) axis: a grid with upper bounds (5,
                ' 9) gives a 6 by 10 pixel bitmap, and t(x, y) fills column x, row y.
                myBitmap.SetPixel(x, y, BlackBodyRadiance(t(x, y)))
            Next
        Next

        ' Draw the images with best quality
        e.Graphics.InterpolationMode = InterpolationMode.HighQualityBilinear
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' Without the half-pixel offset the upscaled image is shifted by half a grid cell, which
        ' is large when the grid has few cells.
        e.Graphics.PixelOffsetMode = PixelOffsetMode.Half

        ' Draw the bitmap scaled to the user control size
        e.Graphics.DrawImage(myBitmap, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)

    End Sub

    ''' <summary>
    ''' Updates the displayed image when data changes.
    ''' </summary>
    Private Sub SelectedPieceChanged(ByVal PieceID As String)

        ' With a fixed piece the event is ignored, so the image stays on the fixed piece.
        If PieceSelectionUpdateMethod = UpdateMethod.Selected Then
            SelectedPiece = PieceID
            Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Updates the displayed image when data changes.
    ''' </summary>
    Private Sub SelectedFurnaceChanged(ByVal FurnaceIndex As Integer) Handles DataProvider.SelectedFuranceChanged

        If FurnaceSelectionUpdateMethod = UpdateMethod.Selected Then
            ' The furnace is set first because the piece is then read from the new furnace;
            ' setting it also moves the piece handler.
            SelectedFurnace = FurnaceIndex

            If PieceSelectionUpdateMethod = UpdateMethod.Selected Then
                SelectedPiece = DataProvider.Item(SelectedFurnace).SelectedPieceID
            End If

            Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Updates the displayed image when data changes.
    ''' </summary>
    Private Sub OnUpdateData(ByVal FurnaceIndex As Integer) Handles DataProvider.DataUpdated

        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.InvokeRequired Then
            ' Invoke runs this method again on the UI thread and blocks the calling thread until
            ' it returns, so the data thread waits for the repaint.
            Dim d As New OnUpdateDataCallback(AddressOf OnUpdateData)
            Me.Invoke(d, New Object() {FurnaceIndex})

        Else
            ' A disposing control or one without a handle cannot be repainted; the update is
            ' dropped.
            If Me.Disposing OrElse Not Me.IsHandleCreated Then
                Return
            End If

            'Only refresh when the correct furnace is selected
            If FurnaceIndex = SelectedFurnace Then
                Debug.Print("Invoke required: {0} for furnace {1}.", Me.InvokeRequired, FurnaceIndex)
                ' Updates for other furnaces are dropped. Refresh repaints synchronously, and
                ' Paint rebuilds the bitmap from current data.
                Refresh()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Matches the OnUpdateData signature so Invoke can marshal the call with its FurnaceIndex
    ''' argument.
    ''' </summary>
    Private Delegate Sub OnUpdateDataCallback(ByVal FurnaceIndex As Integer)
#End Region ' Control Logic

#Region " Routed Events "
#End Region ' Routed Events

#Region " Event Handler Declarations "

    ' Events are not supported by COM Interop when using 
    ' a USerControl.  Marking public events with ComVisible 
    ' will only cause an error in COM Interop assembly registration.

#End Region ' Event Handler Declarations

End Class

#End Region ' COM Visible UserControl

End Namespace
