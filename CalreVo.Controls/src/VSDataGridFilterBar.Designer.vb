Partial Class VSDataGridFilterBar
  Inherits System.Windows.Forms.UserControl

  ' UserControl overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  ' Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents FilterButton As System.Windows.Forms.Button

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VSDataGridFilterBar))
    Me.components = New System.ComponentModel.Container()
    Me.FilterButton = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'FilterButton
    '
    Me.FilterButton.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.FilterButton.BackColor = System.Drawing.Color.Gold
    Me.FilterButton.Image = CType(resources.GetObject("btnRemoveFilters.Image"), System.Drawing.Image)
    Me.FilterButton.Location = New System.Drawing.Point(280, 2)
    Me.FilterButton.Name = "btnRemoveFilters"
    Me.FilterButton.Size = New System.Drawing.Size(20, 20)
    Me.FilterButton.TabIndex = 0
    Me.FilterButton.UseVisualStyleBackColor = False
    '
    'VSDataGridFilterBar
    '
    Me.Controls.Add(Me.FilterButton)
    Me.Name = "VSDataGridFilterBar"
    Me.Size = New System.Drawing.Size(312, 23)
    Me.ResumeLayout(False)
  End Sub


End Class
