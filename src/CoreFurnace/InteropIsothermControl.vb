Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.InteropFormTools

Namespace CoreFurnace
''' <summary>
''' The ComClass attribute takes the three GUID constants declared further down. Hosts that
''' registered the control find it by those values.
''' </summary>
<ComClass(InteropIsothermControl.ClassId, InteropIsothermControl.InterfaceId, InteropIsothermControl.EventsId)> _
Public Class InteropIsothermControl

    Private myBitmap As Bitmap = Nothing

    ''' <summary>
    ''' WithEvents is what lets anything() handle EDataChanged. Assigning a provider in the
    ''' constructor hooks that handler up.
    ''' </summary>
    Private WithEvents IsothermDataProvider As IGetIsothermTemperatures = Nothing

#Region "Interfaces"
    Public Interface IGetIsothermTemperatures
        Function GetIsothermTemperatures() As Double(,)
        Event EDataChanged()
    End Interface
#End Region

#Region "COM Registration Function"
    ' This function is called when the assembly is registered   
    ' for Interop. The function adds extra entries to the registry
    ' So ActiveX hosts know this is a Windows Forms control and uses
    ' .NET security rather than traditional ActiveX security.
    <ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub


#End Region


    ' Note: Hiding shared control properties from VB6 via
    '       the EditorBrowsable attribute causes VB6 to produce
    '       "Object doesn't support this property or method"
    '       when this function is called from VB6. Thus, we will 
    '       simply overide the control properties.
#Region "Control Properties"

    Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ' A control's forecolor is defined to be an OLE_COLOR, meaning
    ' that it can accept either an RGB color or an Ambient Color.
    ' VB6 understands OLE_COLOR, but VB.NET thinks it is an Integer
    ' so we must overload this property with our own definition
    ' in order for the control to be properly used as an Active-X control.
    Overloads Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ' Like ForeColor, BackColor needs to be overloaded.
    Overloads Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ' The background image on the User Control interferes with the Forms
    ' designer. So we simply turn off its assignability here.
    Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            If Not (Value Is Nothing) Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
#End Region

    'These GUIDs are required to expose this class as a COM component, do not change them.
    Public Const ClassId As String = "4b6a3dec-edd0-4cf7-a786-e455040bc132"

    Public Const InterfaceId As String = "8cb8eaa0-9cd4-4374-89d3-929b3aed4963"
    Public Const EventsId As String = "24e8934b-d90a-427c-88ff-bf4b2c759d24"

    Private m_PieceId As String
    Public Property PieceId() As String
        Get
            Return m_PieceId
        End Get
        Set(ByVal Value As String)
            ' Setting this only stores the value and forces a repaint. The grid drawn comes from
            ' the provider's SelectedPiece.
            m_PieceId = Value
            Refresh()
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    ' Handle Losing Focus. Need this so the validation event fires.
    Private Sub UserControl_LostFocus(ByVal sender As Object, _
                    ByVal e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        IsothermDataProvider = FactoryProvider.GetIsothermDataProvider
        OnCreateControl()

    End Sub

    ' Handle the focus/enter events since they don't work properly.
    ' ActiveX controls generate UIActivate and UIDeactivate events
    ' when they get focus. .NET controls handle this differently
    ' and throw Enter/Leave events instead. Therefore, we need to
    ' translate these names for the Active-X host.
    <System.Security.Permissions.SecurityPermission( _
        System.Security.Permissions.SecurityAction.LinkDemand, _
        Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_DESTROY As Integer = &H2
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        ' A host-driven focus change arrives as WM_SETFOCUS and is reported as Enter.
        If m.Msg = WM_SETFOCUS Then
            Me.OnEnter(New EventArgs)
        ElseIf _
           (m.Msg = WM_PARENTNOTIFY AndAlso _
            (m.WParam.ToInt32 = WM_LBUTTONDOWN OrElse _
             m.WParam.ToInt32 = WM_RBUTTONDOWN)) Then

            ' Mouse messages are not broadcast by the Message class 
            ' proper. So we need to snoop on them in order to properly
            ' simulate a SetFocus call for either a Left, or
            ' Right click, because it won't get set due to the missing 
            ' WM_SETFOCUS on a usercontrol.
            If Not Me.ContainsFocus Then
                Me.OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            Dispose()
        End If

        ' The base handler always runs after the translation, so default processing still happens
        ' for every message.
        MyBase.WndProc(m)
    End Sub

    'NOTE: we need to wire this handler up dynamically because
    'otherwise, we can't validate ourselves (ie, ourselves didn't 
    ' get a ValidateINg event).
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, _
                       ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub
    Friend Sub ValidationHandler(ByVal sender As Object, _
                    ByVal e As System.EventArgs)
        ' If focus only moved between child controls, the control as a whole has not been left, so
        ' Leave and validation are skipped.
        If Me.ContainsFocus Then Exit Sub

        ' UserControls don't seem to raise the leave event

        Me.OnLeave(e)

        If Me.CausesValidation Then
            Dim ce As New System.ComponentModel.CancelEventArgs

            Me.OnValidating(ce)

            ' If validation is cancelled but no child is active, nothing takes focus back and
            ' Validated is raised anyway.
            If (ce.Cancel AndAlso Not Me.ActiveControl Is Nothing) Then
                Me.ActiveControl.Focus() ' Attempt to focus on control
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cases are tested top-down, so each band covers [previous threshold, this threshold). For
    ''' example, 1150 is Orange (1123 &lt;= 1150 &lt; 1425) and 1501 is Wheat. NaN fails every
    ''' comparison and ends up LightSteelBlue.
    ''' </summary>
    Private Overloads Function BlackBodyRadiance(ByVal Temperature As Double) As System.Drawing.Color
        Select Case Temperature
            Case Is < 200
                Return Color.DarkGray
            Case Is < 525
                Return Color.OrangeRed
            Case Is < 1123
                Return Color.DarkOrange
            Case Is < 1425
                Return Color.Orange
            Case Is < 1725
                Return Color.Wheat
            Case Is < 2025
                Return Color.PapayaWhip
            Case Is < 2325
                Return Color.AliceBlue
            Case Is < 2625
                Return Color.Lavender
            Case Else
                Return Color.LightSteelBlue
        End Select
    End Function

#Region "Draw Bitmap"
    Private Sub InteropIsothermControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The grid is fetched again on every paint, so the image always follows the provider's
        ' current selection.
        Dim Temps(,) As Double = IsothermDataProvider.GetIsothermTemperatures()
        ' The bitmap is sized once, from the first grid, with width from dimension 0 and height
        ' from dimension 1. Later grids must keep that shape. The asserts only check this in debug
        ' builds.
        If myBitmap Is Nothing Then myBitmap = New Bitmap(Temps.GetUpperBound(0) + 1, Temps.GetUpperBound(1) + 1)
        Debug.Assert((myBitmap.Width = Temps.GetUpperBound(0) + 1), "You're isotherm bitmap changed sizes.")
        Debug.Assert((myBitmap.Height = Temps.GetUpperBound(1) + 1), "You're isotherm bitmap changed sizes.")
        For x As Integer = 0 To (myBitmap.Width - 1)
            For y As Integer = 0 To (myBitmap.Height - 1)
                ' Temps(x, y) puts each inner initializer row of the data down one screen column.
                ' For example, Piece1's {159, 240, 136} fills column x = 0.
                myBitmap.SetPixel(x, y, BlackBodyRadiance(Temps(x, y)))
            Next y
        Next x

        ' The 3x3 bitmap is stretched across the whole control. Bilinear interpolation blends
        ' neighbouring cells into a gradient instead of hard blocks.
        e.Graphics.InterpolationMode = InterpolationMode.HighQualityBilinear
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' A half-pixel offset maps source pixel centres onto the stretched area, which keeps the
        ' edge cells from being cut to half width.
        e.Graphics.PixelOffsetMode = PixelOffsetMode.Half

        ' The image fills the full client area, so the aspect ratio follows the control's size
        ' rather than the grid's.
        e.Graphics.DrawImage(myBitmap, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
    End Sub
#End Region

    Private Sub anything() Handles IsothermDataProvider.EDataChanged
        ' Refresh invalidates the control and repaints it at once, so the new selection's grid is
        ' read and drawn before the setter in the provider returns.
        Me.Refresh()
    End Sub

End Class
End Namespace
