Partial Class FormFormat
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer = Nothing

    Private Sub InitializeComponent()
        Me.gbTrue = New System.Windows.Forms.GroupBox
        Me.pnlText = New System.Windows.Forms.Panel()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.lblText = New System.Windows.Forms.Label()
        Me.gbHelp = New System.Windows.Forms.GroupBox()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.lblExampleTitle = New System.Windows.Forms.Label()
        Me.lbType = New System.Windows.Forms.ListBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblDateTimeFormat = New System.Windows.Forms.Label()
        Me.lbDateTimeFormat = New System.Windows.Forms.ListBox()
        Me.gbTrue.SuspendLayout()
        Me.pnlText.SuspendLayout()
        Me.gbHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTrue
        '
        Me.gbTrue.Controls.Add(Me.pnlText)
        Me.gbTrue.Controls.Add(Me.gbHelp)
        Me.gbTrue.Controls.Add(Me.lblExampleTitle)
        Me.gbTrue.Controls.Add(Me.lbType)
        Me.gbTrue.Controls.Add(Me.lblType)
        Me.gbTrue.Location = New System.Drawing.Point(12, 12)
        Me.gbTrue.Name = "gbTrue"
        Me.gbTrue.Size = New System.Drawing.Size(371, 240)
        Me.gbTrue.TabIndex = 0
        Me.gbTrue.TabStop = False
        Me.gbTrue.Text = "データ形式"
        '
        'pnlText
        '
        Me.pnlText.Controls.Add(Me.lbDateTimeFormat)
        Me.pnlText.Controls.Add(Me.lblDateTimeFormat)
        Me.pnlText.Controls.Add(Me.txtText)
        Me.pnlText.Controls.Add(Me.lblText)
        Me.pnlText.Location = New System.Drawing.Point(123, 105)
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Size = New System.Drawing.Size(243, 111)
        Me.pnlText.TabIndex = 6
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(80, 3)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(159, 21)
        Me.txtText.TabIndex = 5
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(3, 6)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(71, 12)
        Me.lblText.TabIndex = 4
        Me.lblText.Text = "NULL文字列"
        '
        'gbHelp
        '
        Me.gbHelp.Controls.Add(Me.lblExample)
        Me.gbHelp.Location = New System.Drawing.Point(126, 55)
        Me.gbHelp.Name = "gbHelp"
        Me.gbHelp.Size = New System.Drawing.Size(236, 44)
        Me.gbHelp.TabIndex = 3
        Me.gbHelp.TabStop = False
        Me.gbHelp.Text = "例"
        '
        'lblExample
        '
        Me.lblExample.AutoSize = True
        Me.lblExample.Location = New System.Drawing.Point(6, 17)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(29, 12)
        Me.lblExample.TabIndex = 1
        Me.lblExample.Text = "例"
        '
        'lblExampleTitle
        '
        Me.lblExampleTitle.AutoSize = True
        Me.lblExampleTitle.Location = New System.Drawing.Point(6, 60)
        Me.lblExampleTitle.Name = "lblExampleTitle"
        Me.lblExampleTitle.Size = New System.Drawing.Size(77, 12)
        Me.lblExampleTitle.TabIndex = 2
        Me.lblExampleTitle.Text = "データ形式"
        '
        'lbType
        '
        Me.lbType.FormattingEnabled = True
        Me.lbType.ItemHeight = 12
        Me.lbType.Items.AddRange(New Object() {"真偽値", "文字列", "整数", "10進数", "日付"})
        Me.lbType.Location = New System.Drawing.Point(6, 80)
        Me.lbType.Name = "lbType"
        Me.lbType.Size = New System.Drawing.Size(114, 136)
        Me.lbType.TabIndex = 1
        AddHandler Me.lbType.SelectedIndexChanged, AddressOf Me.OnLbTypeSelectedIndexChanged
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(6, 17)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(29, 12)
        Me.lblType.TabIndex = 0
        Me.lblType.Text = "種類"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(185, 261)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        AddHandler Me.btnOK.Click, AddressOf Me.OnOkButtonClick
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(266, 261)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDateTimeFormat
        '
        Me.lblDateTimeFormat.AutoSize = True
        Me.lblDateTimeFormat.Location = New System.Drawing.Point(3, 30)
        Me.lblDateTimeFormat.Name = "lblDateTimeFormat"
        Me.lblDateTimeFormat.Size = New System.Drawing.Size(47, 12)
        Me.lblDateTimeFormat.TabIndex = 6
        Me.lblDateTimeFormat.Text = "書式指定"
        Me.lblDateTimeFormat.Visible = False
        '
        'lbDateTimeFormat
        '
        Me.lbDateTimeFormat.FormattingEnabled = True
        Me.lbDateTimeFormat.ItemHeight = 12
        Me.lbDateTimeFormat.Location = New System.Drawing.Point(5, 45)
        Me.lbDateTimeFormat.Name = "lbDateTimeFormat"
        Me.lbDateTimeFormat.Size = New System.Drawing.Size(234, 64)
        Me.lbDateTimeFormat.TabIndex = 7
        Me.lbDateTimeFormat.Visible = False
        AddHandler Me.lbDateTimeFormat.SelectedIndexChanged, AddressOf Me.lbDateTimeFormat_SelectedIndexChanged
        '
        'FormFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 291)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbTrue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFormat"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "書式設定"
        Me.gbTrue.ResumeLayout(False)
        Me.gbTrue.PerformLayout()
        Me.pnlText.ResumeLayout(False)
        Me.pnlText.PerformLayout()
        Me.gbHelp.ResumeLayout(False)
        Me.gbHelp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private gbTrue As System.Windows.Forms.GroupBox
    Private pnlText As System.Windows.Forms.Panel
    Private txtText As System.Windows.Forms.TextBox
    Private lblText As System.Windows.Forms.Label
    Private gbHelp As System.Windows.Forms.GroupBox
    Private lblExample As System.Windows.Forms.Label
    Private lblExampleTitle As System.Windows.Forms.Label
    Private lbType As System.Windows.Forms.ListBox
    Private lblType As System.Windows.Forms.Label
    Private btnOK As System.Windows.Forms.Button
    Private btnCancel As System.Windows.Forms.Button
    Private lblDateTimeFormat As System.Windows.Forms.Label
    Private lbDateTimeFormat As System.Windows.Forms.ListBox
    Private nudPostfixZero As System.Windows.Forms.NumericUpDown
    Private lblPostfixZero As System.Windows.Forms.Label
End Class
