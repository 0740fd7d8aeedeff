<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VSColorPad
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Private WithEvents ColorToolStrip As System.Windows.Forms.ToolStrip

  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.ColorToolStrip = New System.Windows.Forms.ToolStrip()
    Me.SuspendLayout()
    Me.ColorToolStrip.Dock = System.Windows.Forms.DockStyle.None
    Me.ColorToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ColorToolStrip.Location = New System.Drawing.Point(100, 0)
    Me.ColorToolStrip.Name = "ColorToolStrip"
    Me.ColorToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.ColorToolStrip.TabIndex = 0
    Me.Controls.Add(Me.ColorToolStrip)
    Me.Name = "VSColorPad"
    Me.Size = New System.Drawing.Size(200, 25)
    Me.ResumeLayout(False)
    Me.PerformLayout()
  End Sub

End Class
