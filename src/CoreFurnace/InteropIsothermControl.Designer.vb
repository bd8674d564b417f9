Namespace CoreFurnace
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InteropIsothermControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose( _
                ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then components.Dispose()
        ' Unhooks EDataChanged, so the shared provider neither keeps nor repaints this control.
        If disposing Then IsothermDataProvider = Nothing
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'InteropIsothermControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "InteropIsothermControl"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
