' Stand-in for the ActiveXControlHelpers module of the Microsoft.InteropFormTools assembly, which
' no package registry serves. Only the members the controls call are here.
Imports System.Runtime.CompilerServices

Public Module ActiveXControlHelpers

    ' OLE system colours carry this high bit; the low bits are a GetSysColor index.
    Private Const SystemColorFlag As Integer = &H80000000

    ' The system colours in GetSysColor index order; index 25 is not used by Windows.
    Private ReadOnly SystemColorTable() As KnownColor = {
        KnownColor.ScrollBar, KnownColor.Desktop, KnownColor.ActiveCaption, KnownColor.InactiveCaption,
        KnownColor.Menu, KnownColor.Window, KnownColor.WindowFrame, KnownColor.MenuText,
        KnownColor.WindowText, KnownColor.ActiveCaptionText, KnownColor.ActiveBorder, KnownColor.InactiveBorder,
        KnownColor.AppWorkspace, KnownColor.Highlight, KnownColor.HighlightText, KnownColor.Control,
        KnownColor.ControlDark, KnownColor.GrayText, KnownColor.ControlText, KnownColor.InactiveCaptionText,
        KnownColor.ControlLightLight, KnownColor.ControlDarkDark, KnownColor.ControlLight, KnownColor.InfoText,
        KnownColor.Info, 0, KnownColor.HotTrack, KnownColor.GradientActiveCaption,
        KnownColor.GradientInactiveCaption, KnownColor.MenuHighlight, KnownColor.MenuBar}

    ' The validation handler each user control handed to WireUpHandlers, for HandleFocus.
    Private ReadOnly ValidationHandlers As New ConditionalWeakTable(Of Object, EventHandler)

    Public Function GetColorFromOleColor(ByVal oleColor As Integer) As Color
        If (oleColor And SystemColorFlag) <> 0 Then
            Return Color.FromKnownColor(SystemColorTable(oleColor And &HFF))
        End If
        Return ColorTranslator.FromOle(oleColor)
    End Function

    Public Function GetOleColorFromColor(ByVal color As Color) As Integer
        Dim index As Integer = If(color.IsSystemColor, Array.IndexOf(SystemColorTable, color.ToKnownColor()), -1)
        If index >= 0 Then
            Return SystemColorFlag Or index
        End If
        Return ColorTranslator.ToOle(color)
    End Function

    ''' <summary>
    ''' Runs the handler whenever the control, or any control inside it, loses focus.
    ''' </summary>
    Public Sub WireUpHandlers(ByVal control As Control, ByVal handler As EventHandler)
        ValidationHandlers.GetValue(handler.Target, Function(owner) handler)
        AddHandler control.LostFocus, handler
        For Each child As Control In control.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

    ''' <summary>
    ''' Runs the user control's validation handler, which raises Leave and the validation events
    ''' once focus is outside the control.
    ''' </summary>
    Public Sub HandleFocus(ByVal userControl As UserControl)
        Dim handler As EventHandler = Nothing
        If ValidationHandlers.TryGetValue(userControl, handler) Then
            handler(userControl, EventArgs.Empty)
        End If
    End Sub

End Module
