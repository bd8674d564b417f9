#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region ' Option Statements

#Region " Imports "

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms

#End Region ' Imports

Namespace GalraNix

#Region " COM Visible UserControl "

<ComClass(InteropFurnaceSelector.ClassId, InteropFurnaceSelector.InterfaceId, InteropFurnaceSelector.EventsId)> _
Public Class InteropFurnaceSelector

#Region " Component Interop GUIDs "

    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    ' These are intended for advanced users only.
    ' The interface of the class. Used with the Class Property
    Public Const ClassId As String = "348e5d2b-30a6-4392-967c-ac6e7edf373f"
    'Public interface associated with class
    Public Const InterfaceId As String = "bb3013d0-83c3-4bce-abdc-caf74a8abf26"
    'Events interface
    Public Const EventsId As String = "9994443b-fd9d-45ad-bc03-21ed06f39b6e"

#End Region ' Component Interop GUIDs

    Private WithEvents DataProvider As DataAccessLayer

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

    ''' <summary>
    ''' Redeclared so the property appears on the COM class interface; it only forwards to the base
    ''' control.
    ''' </summary>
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
    ''' COM clients pass colours as OLE colour integers; these convert to and from System.Drawing
    ''' colours.
    ''' </summary>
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

    ''' <summary>
    ''' Always reads Nothing and always clears the base image; a non-null value only shows a notice.
    ''' </summary>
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

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles Me.LostFocus

        ActiveXControlHelpers.HandleFocus(Me)

    End Sub

    Public Sub New()
        MyBase.New()

        ' The factory's provider must be a DataAccessLayer, otherwise this CType throws before any
        ' control is built.
        DataProvider = CType(FactoryProvider.GetDataProvider(), DataAccessLayer)

        InitializeComponent()

        ' Runs after InitializeComponent, which creates the buttons. Index 0 checks Furnace 1 and
        ' any other value checks Furnace 2; the resulting CheckedChanged writes the index back, so
        ' a stored value other than 0 or 1 becomes 1.
        If DataProvider.SelectedFurnaceIndex = 0 Then RadioButton1.Checked = True _
            Else RadioButton2.Checked = True

        'Note: OnCreateControl is not raised on the user control when using the
        'ActiveX Interop and is up to the developer to call it, but, you 
        'should consider calling this in the 
        'constructor or from your control's Paint event (if it doesn't have one
        'make sure you call e.Graphics.Clear to clear the control's
        'background) to make sure it is called.
        OnCreateControl()

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)

        'Note: OnEnter is not raised on the user control when using the
        'ActiveX Interop (since the container is really the parent form
        'and the form is already "entered") but you should consider 
        'Calling Update() from your OnEnter event 
        'to make sure it is called.
        If m.Msg = &H7 Then

            MyBase.OnEnter(New System.EventArgs())

            'Note: OnValidating and OnValidated are not 
            'raised on the user control when using the
            'ActiveX Interop and should not be called.

        ElseIf (m.Msg = &H210 AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204)) Then
            'Note: WParam == MouseDown/Up 

            If Not MyBase.ContainsFocus Then
                MyBase.OnEnter(New System.EventArgs())
            End If

        ElseIf m.Msg = &H2 Then

            ' WM_DESTROY: the guard keeps Dispose from running again when the handle is destroyed
            ' during disposal. Base processing below still runs afterwards.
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

        ' Runs when a child loses focus; the Leave and validation steps only fire once focus has
        ' left the whole control. A cancelled Validating returns focus to the active child instead
        ' of raising Validated.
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

#Region " Routed Events "

    ''' <summary>
    ''' Fires for both the button being checked and the one being cleared. Only RadioButton1 is
    ''' read, so once both settle the provider holds 0 for Furnace 1 and 1 for Furnace 2.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        If RadioButton1.Checked Then
            DataProvider.SelectedFurnaceIndex = 0
        Else
            DataProvider.SelectedFurnaceIndex = 1
        End If
    End Sub

#End Region ' Routed Events

#Region " Event Handler Declarations "

    ' Events are not supported by COM Interop when using 
    ' a USerControl.  Marking public events with ComVisible 
    ' will only cause an error in COM Interop assembly registration.

#End Region ' Event Handler Declarations

End Class

#End Region ' COM Visible UserControl

End Namespace
