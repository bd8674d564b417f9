' A Windows Forms user control exposed to COM that lists pieces and keeps the list's selection in
' step with one furnace from a data provider. The constructor gets the provider from a factory,
' binds to a furnace and selects the matching list entry. Picking an entry writes the piece ID
' back to that furnace, while the furnace's SelectedPieceChanged event and the provider's
' furnace-change event move the selection the other way. The SelectedFurnace setter moves the
' piece-change subscription from the old furnace to the new one, so the provider must be assigned
' before it runs. Focus, validation and COM registration plumbing are forwarded to the hosting COM
' container.
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace GalraNix
<ComClass(InteropSelectionControl.ClassId, InteropSelectionControl.InterfaceId, InteropSelectionControl.EventsId)> _
Public Class InteropSelectionControl

    Inherits System.Windows.Forms.UserControl

#Region "COM GUIDs"
    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "2457edff-cf0a-4455-99e5-3c729a4e78d7"
    Public Const InterfaceId As String = "edc1e118-a598-46df-a336-363cb7cad0e3"
    Public Const EventsId As String = "3bad13a5-f403-4122-aab2-c1346362890e"
#End Region

#Region "COM Registration"
    ' These routines perform the additional COM registration needed by 
    ' Interop UserControls

    <ComRegisterFunction(), _
    EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM; the work is delegated to the shared
        ' helper, and Unregister mirrors it.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsableAttribute(EditorBrowsableState.Never), _
    ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    ''' <summary>
    ''' WithEvents lets the Handles clause on SelectedFurnaceChanged subscribe to whichever provider
    ''' is assigned here.
    ''' </summary>
    Private WithEvents DataProvider As IGetDataAccessLayer

#Region "COM Control Interface"
    ' This COM properties and methods visible to a COM parent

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

    ''' <summary>
    ''' COM clients pass colors as OLE color integers, so values are converted in both directions
    ''' around the inherited Color.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            Return GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = GetColorFromOleColor(value)
        End Set
    End Property

    Public Shadows Property BackgroundColor() As Integer
        Get
            Return GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = GetColorFromOleColor(value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing ' Needing to return something, this will return 
            ' nothing. The Set should always set it to nothing.
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is " & _
                        "not supported, please use a PictureBox instead.", _
                        MsgBoxStyle.Information)
            End If
            ' The stored image is always cleared, even after the message box for a non-Nothing
            ' value, so the getter's Nothing stays accurate.
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Private m_SelectedFurnace As Integer
    <Description("The index of the furnace, this value is overridden if the " & _
        "update method is set to Selected."), _
    Category("Data")> _
    Public Shadows Property SelectedFurnace() As Integer
        Get
            Return m_SelectedFurnace
        End Get
        Set(ByVal value As Integer)
            ' Unsubscribe from the currently bound furnace first, or the old furnace would keep
            ' changing this list; on the first call the field is still 0, so furnace 0 is
            ' targeted.
            RemoveHandler DataProvider.Item(m_SelectedFurnace).SelectedPieceChanged, _
                AddressOf SelectedPieceChanged
            ' In Selected mode the passed value is ignored: setting 3 while the provider's
            ' selected index is 1 binds furnace 1.
            If FurnaceSelectionMethod = UpdateMethod.Fixed Then
                m_SelectedFurnace = value
            Else
                m_SelectedFurnace = DataProvider.SelectedFurnaceIndex
            End If
            AddHandler DataProvider.Item(m_SelectedFurnace).SelectedPieceChanged, _
                AddressOf SelectedPieceChanged
        End Set
    End Property

    ''' <summary>
    ''' Left uninitialised this is 0, which is UpdateMethod.Selected, so new controls follow the
    ''' provider.
    ''' </summary>
    Private m_FurnaceSelectionMethod As UpdateMethod
    <Description("Binds the furnace selection to the selected furnace."), _
    Category("Data")> _
    Public Shadows Property FurnaceSelectionMethod() As UpdateMethod
        Get
            Return m_FurnaceSelectionMethod
        End Get
        Set(ByVal value As UpdateMethod)
            m_FurnaceSelectionMethod = value
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        HandleFocus(Me)
    End Sub

    Public Sub New()
        MyBase.New()
        ' The provider must be set before the SelectedFurnace assignment below, because that
        ' setter dereferences it.
        DataProvider = FactoryProvider.GetDataProvider()

        InitializeComponent()
        SelectedFurnace = DataProvider.SelectedFurnaceIndex
        ' FindString returns -1 when the ID is not listed, and setting SelectedIndex to -1 clears
        ' the selection.
        ListBox1.SelectedIndex = _
            ListBox1.FindString(DataProvider.Item(SelectedFurnace).SelectedPieceID)
        Me.OnCreateControl()
    End Sub

    ' Raises the Enter event when the control receives the focus or a child
    ' is clicked, and disposes the control when its window is destroyed.
    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' MyBase.WndProc still runs for every message, so these branches only add events or
        ' disposal on top of normal handling.
        If (m.Msg = &H7) Then
            Me.OnEnter(New EventArgs())
        ElseIf m.Msg = &H210 _
                                        AndAlso (m.WParam.ToInt32 = &H201 _
                                        OrElse m.WParam.ToInt32 = &H204) Then
            ' Avoids raising Enter a second time when focus is already inside this control.
            If Not Me.ContainsFocus Then
                Me.OnEnter(New EventArgs())
            End If

        ElseIf (m.Msg = &H2) AndAlso _
                    (Not Me.IsDisposed) AndAlso _
                    (Not Me.Disposing) Then
            Me.Dispose()
        End If

        MyBase.WndProc(m)
    End Sub

    ' Wire up Interop event handlers for validating, etc. routines.
    Private Sub InteropUserControl_ControlAdded( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles Me.ControlAdded

        ActiveXControlHelpers.WireUpHandlers(e.Control, _
            AddressOf ValidationHandler)
    End Sub

    ' Performs Validating and Validated event handling for Interop 
    ' children
    Friend Sub ValidationHandler( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs)

        ' Focus moving between children of this control is not a leave, so nothing is raised.
        If Me.ContainsFocus Then Exit Sub

        ' Fire Leave event for this Interop UserControl
        MyBase.OnLeave(e)

        If Me.CausesValidation Then

            Dim ce As New System.ComponentModel.CancelEventArgs()
            ' Fire Validating event for this Interop UserControl
            Me.OnValidating(ce)

            ' A cancelled Validating returns focus to the active child and skips Validated.
            If ce.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                MyBase.OnValidated(e)
            End If
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim lb As ListBox = CType(sender, ListBox)
        ' A cleared selection, such as after a failed FindString, leaves the furnace's stored
        ' piece ID untouched.
        If lb.SelectedItem Is Nothing Then
            Return
        Else
            DataProvider.Item(m_SelectedFurnace).SelectedPieceID = CType(lb.SelectedItem, String)
        End If
    End Sub

    Private Sub SelectedFurnaceChanged(ByVal FurnaceIndex As Integer) _
            Handles DataProvider.SelectedFuranceChanged
        ' In Fixed mode the provider's furnace changes are ignored.
        If Me.FurnaceSelectionMethod = UpdateMethod.Selected Then
            ' The setter rebinds the piece-change subscription before the list is reselected from
            ' the new furnace.
            Me.SelectedFurnace = FurnaceIndex
            Me.ListBox1.SelectedIndex = _
                Me.ListBox1.FindString(DataProvider.Item(Me.SelectedFurnace).SelectedPieceID)
            Me.Refresh()
        End If
    End Sub

    Private Sub ListBox1_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles ListBox1.Layout
        ' Reapplying the selection on every layout pass keeps the list matched to the furnace's
        ' stored piece ID.
        Dim i As Integer = _
                Me.ListBox1.FindString(DataProvider.Item(Me.SelectedFurnace).SelectedPieceID)
        Me.ListBox1.SelectedIndex = i
    End Sub

    ' The Selected piece value has changed in the database, update the pieces
    ' that are rendered.
    Private Sub SelectedPieceChanged(ByVal PieceID As String)
        ' Only raised by the currently bound furnace, since the SelectedFurnace setter moves this
        ' subscription.
        Me.ListBox1.SelectedIndex = _
            Me.ListBox1.FindString(PieceID)
        Me.Refresh()
    End Sub
End Class
End Namespace
