Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports InteropIsothermControl

''' <summary>
''' Jobs J6 to J8: what an ActiveX host sets, sends and registers, through the controls.
''' </summary>
Public Class HostTests

    <Fact>
    Public Sub ColoursTakeOleValuesAndVisibleAndEnabledPassThrough()
        With Program.Form
            ' Declared As Object so the late-bound BackgroundColor and ForegroundColor reach each
            ' control's own OLE colour properties.
            For Each control As Object In {.InteropIsothermControl1, .InteropSelectionControl1, .InteropFurnaceSelector1}
                ' Saved so the shared form gets its colour back in Finally.
                Dim original As Integer = control.BackgroundColor
                Try
                    OnUi(Sub()
                             ' With the high bit set, the low byte is a SystemColorTable index:
                             ' 0x0F is KnownColor.Control and 0x12 is ControlText.
                             control.BackgroundColor = &H8000000F
                             control.ForegroundColor = &H80000012
                         End Sub)
                    Assert.Equal(SystemColors.Control, control.BackColor)
                    Assert.Equal(SystemColors.ControlText, control.ForeColor)
                    ' Reading back must give the OLE value, because a system colour maps back to
                    ' the flag Or its table index.
                    Assert.Equal(&H8000000F, control.BackgroundColor)
                    Assert.Equal(&H80000012, control.ForegroundColor)
                    ' Without the high bit, ColorTranslator.FromOle reads 6908265, which is
                    ' 0x696969, as red, green and blue of 105 each, which is DimGray.
                    OnUi(Sub() control.BackgroundColor = 6908265)
                    ' Compared as ARGB because a colour built from RGB values is not Equal to the
                    ' named Color.DimGray.
                    Assert.Equal(Color.DimGray.ToArgb(), control.BackColor.ToArgb())
                    Assert.Equal(6908265, control.BackgroundColor)

                    OnUi(Sub()
                             control.Visible = False
                             control.Enabled = False
                         End Sub)
                    Assert.False(CType(control, Control).Visible)
                    Assert.False(CType(control, Control).Enabled)
                Finally
                    OnUi(Sub()
                             control.BackgroundColor = original
                             control.Visible = True
                             control.Enabled = True
                         End Sub)
                End Try
            Next
        End With
    End Sub

    <Fact>
    Public Sub FocusLeavingAListForAnotherWindowRaisesLeaveAndValidation()
        Dim list As GalraNix.InteropSelectionControl = Program.Form.InteropSelectionControl1
        Dim other As Form = Nothing
        Dim raised As New List(Of String)
        Dim cancel As Boolean
        Dim onLeave As EventHandler = Sub() raised.Add("Leave")
        Dim onValidating As ComponentModel.CancelEventHandler = Sub(sender, e)
                                                                    raised.Add("Validating")
                                                                    e.Cancel = cancel
                                                                End Sub
        Dim onValidated As EventHandler = Sub() raised.Add("Validated")
        AddHandler list.Leave, onLeave
        AddHandler list.Validating, onValidating
        AddHandler list.Validated, onValidated
        ' Activating the target's form first makes each move a real switch between windows, and
        ' the sleep lets the UI thread handle the focus messages.
        Dim moveFocus = Sub(target As Control)
                            OnUi(Sub()
                                     target.FindForm().Activate()
                                     target.Focus()
                                 End Sub)
                            Threading.Thread.Sleep(300)
                        End Sub
        OnUi(Sub()
                 other = New Form
                 other.Controls.Add(New TextBox)
                 other.Show()
             End Sub)
        Try
            ' The first move only puts focus in the list; the events come from the second move,
            ' out of the user control.
            moveFocus(list.ListBox1)
            moveFocus(other.Controls(0))
            Assert.Equal({"Leave", "Validating", "Validated"}, raised)

            ' A cancelled Validating puts focus back in the list.
            cancel = True
            ' The list is refocused before Clear, so no events from this move are counted.
            moveFocus(list.ListBox1)
            raised.Clear()
            moveFocus(other.Controls(0))
            ' Cancelling stops the sequence after Validating.
            Assert.Equal({"Leave", "Validating"}, raised)
            Assert.True(list.ListBox1.Focused)
        Finally
            ' The handlers come off the shared list so later tests don't record into this one.
            RemoveHandler list.Leave, onLeave
            RemoveHandler list.Validating, onValidating
            RemoveHandler list.Validated, onValidated
            OnUi(Sub() other.Dispose())
        End Try
    End Sub

    <Fact>
    Public Sub ChildClicksRaiseEnterAndDestroyDisposes()
        OnUi(Sub()
                 ' A new selector outside Form1, so destroying it leaves the shared form intact.
                 Dim selector As New GalraNix.InteropFurnaceSelector
                 Dim entered As Integer
                 AddHandler selector.Enter, Sub() entered += 1
                 ' WndProc is protected, so it is reached through reflection, with a zero handle
                 ' and lParam and the notify code in wParam.
                 Dim send = Sub(msg As Integer, wParam As Integer) GetType(Control) _
                     .GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance) _
                     .Invoke(selector, {Message.Create(IntPtr.Zero, msg, New IntPtr(wParam), IntPtr.Zero)})
                 ' WM_PARENTNOTIFY for a left and a right button press on a child, and a move, which is not one.
                 send(&H210, &H201)
                 send(&H210, &H204)
                 send(&H210, &H200)
                 Assert.Equal(2, entered)
                 ' 0x0002 is WM_DESTROY, which the selector must answer by disposing itself.
                 send(&H2, 0)
                 Assert.True(selector.IsDisposed)
             End Sub)
    End Sub

    <Fact>
    Public Sub RegisterFunctionsMarkAndUnmarkEachControlsClassId()
        ' The names without GalraNix resolve to the older controls that HostForm places.
        Dim controls() As Type = {GetType(GalraNix.InteropIsothermControl), GetType(GalraNix.InteropSelectionControl),
                                  GetType(GalraNix.InteropFurnaceSelector), GetType(InteropSelectionControl),
                                  GetType(CoreFurnace.InteropIsothermControl)}
        ' Finds the single non-public Shared method that carries the given attribute and calls it
        ' with the type, as regasm does for each registered class.
        Dim regasm = Sub(control As Type, attribute As Type) control.GetMethods(BindingFlags.NonPublic Or BindingFlags.Static) _
            .Single(Function(method) method.IsDefined(attribute, False)).Invoke(Nothing, {control})
        ' All five are registered first, as regasm does for the assembly, so a CLSID that two
        ' classes share loses its entries when the first of them is unregistered.
        For Each control As Type In controls
            regasm(control, GetType(ComRegisterFunctionAttribute))
        Next
        For Each control As Type In controls
            ' Built from each class's public ClassId field, in the same upper-case braced form
            ' that ComRegistration uses for the key.
            Dim controlKey As String = "CLSID\{" & control.GetField("ClassId").GetValue(Nothing).ToString().ToUpperInvariant() & "}\Control"
            Assert.NotNull(Registry.ClassesRoot.OpenSubKey(controlKey))
            ' Unregistering deletes only the Control and MiscStatus subkeys, so the check is that
            ' Control is gone.
            regasm(control, GetType(ComUnregisterFunctionAttribute))
            Assert.Null(Registry.ClassesRoot.OpenSubKey(controlKey))
        Next
    End Sub
End Class
