Namespace GalraNix

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InteropIsothermControl
    Inherits System.Windows.Forms.UserControl

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose( _
        ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        ' Unhooks the provider's and the furnace's events, so the shared provider neither keeps
        ' nor calls this control.
        If disposing AndAlso DataProvider IsNot Nothing Then
            RemoveHandler DataProvider.Item(m_SelectedFurnace).SelectedPieceChanged, AddressOf SelectedPieceChanged
            DataProvider = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'Required by the Component Designer
    'It can be modified using the Component Designer.  
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InteropIsothermControl))
        Me.SuspendLayout()
        '
        'InteropIsothermControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "InteropIsothermControl"
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
