Partial Public Class VSDataGridViewLiteLiteFilterBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ClearButton As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VSDataGridFilterBar))
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ClearButton
        '
        Me.ClearButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ClearButton.BackColor = System.Drawing.Color.Gold
        Me.ClearButton.Image = CType(resources.GetObject("btnRemoveFilters.Image"), System.Drawing.Image)
        Me.ClearButton.Location = New System.Drawing.Point(280, 2)
        Me.ClearButton.Name = "btnRemoveFilters"
        Me.ClearButton.Size = New System.Drawing.Size(19, 19)
        Me.ClearButton.TabIndex = 0
        '
        'VSDataGridViewLiteLiteFilterBar
        '
        Me.Controls.Add(Me.ClearButton)
        Me.Name = "VSDataGridViewLiteLiteFilterBar"
        Me.Size = New System.Drawing.Size(312, 32)
        Me.ResumeLayout(False)

    End Sub

End Class
