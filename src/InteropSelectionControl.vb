Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.InteropFormTools
Imports InteropIsothermControl.CoreFurnace

''' <summary>
''' The ComClass attribute takes the GUID constants declared below. Registered hosts locate this
''' control through them.
''' </summary>
<ComClass(InteropSelectionControl.ClassId, InteropSelectionControl.InterfaceId, InteropSelectionControl.EventsId)> _
Public Class InteropSelectionControl

#Region "Interfaces"
    Public Interface ISelectedPiece
        Property SelectedPiece() As String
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
    Public Const ClassId As String = "17b5878a-a064-49d9-b96c-a9aa684befbc"
    Public Const InterfaceId As String = "f2c51776-0f2d-4126-8bf4-0ffdf8c56656"
    Public Const EventsId As String = "06f97490-1c65-41da-b74e-512ed75fc765"

    ' Properties
    Property PieceID() As String
        Get
            Return CStr(ListBox1.SelectedItem)
        End Get
        Set(ByVal Value As String)
            ' Nothing and any string not in the list are ignored without error, and the current
            ' selection stays as it is. Matching uses Items.Contains, so the string must equal a
            ' list item exactly.
            If Value IsNot Nothing Then
                If ListBox1.Items.Contains(Value) Then
                    ' When this changes the selection, it raises SelectedIndexChanged. That
                    ' handler pushes the value to the shared provider, which in turn repaints the
                    ' isotherm control.
                    ListBox1.SelectedItem = Value
                End If
            End If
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

        m_SelectedPieceProvider = CoreFurnace.FactoryProvider.GetSelectedProvider()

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
        ' If focus only moved between children such as ListBox1, the control has not been left, so
        ' Leave and validation are skipped.
        If Me.ContainsFocus Then Exit Sub

        ' UserControls don't seem to raise the leave event

        Me.OnLeave(e)

        If Me.CausesValidation Then
            Dim ce As New System.ComponentModel.CancelEventArgs

            Me.OnValidating(ce)

            ' If validation is cancelled but there is no active child, nothing regains focus and
            ' Validated is still raised.
            If (ce.Cancel AndAlso Not Me.ActiveControl Is Nothing) Then
                Me.ActiveControl.Focus() ' Attempt to focus on control
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    Private m_SelectedPieceProvider As ISelectedPiece

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Every selection change is written to the shared provider, which raises EDataChanged. The
        ' cast assumes the sender is a ListBox, and only ListBox1 is wired to this handler.
        Me.m_SelectedPieceProvider.SelectedPiece = CStr(CType(sender, ListBox).SelectedItem)
    End Sub

End Class
