<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlPanelAxeCube
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chk_RepartitionCum_Report = New System.Windows.Forms.CheckBox()
        Me.Chk_Cum_Report = New System.Windows.Forms.CheckBox()
        Me.chk_Repartition_Report = New System.Windows.Forms.CheckBox()
        Me.Chk_Sum_Report = New System.Windows.Forms.CheckBox()
        Me.chk_Score_Report = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chk_RepartitionCum_Report
        '
        Me.chk_RepartitionCum_Report.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_RepartitionCum_Report.BackColor = System.Drawing.Color.Transparent
        Me.chk_RepartitionCum_Report.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_RepartitionCum_Report.Location = New System.Drawing.Point(107, 239)
        Me.chk_RepartitionCum_Report.Name = "chk_RepartitionCum_Report"
        Me.chk_RepartitionCum_Report.Size = New System.Drawing.Size(175, 24)
        Me.chk_RepartitionCum_Report.TabIndex = 34
        Me.chk_RepartitionCum_Report.Text = "Répartition cumulée"
        Me.chk_RepartitionCum_Report.UseVisualStyleBackColor = False
        '
        'Chk_Cum_Report
        '
        Me.Chk_Cum_Report.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Chk_Cum_Report.BackColor = System.Drawing.Color.Transparent
        Me.Chk_Cum_Report.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Cum_Report.Location = New System.Drawing.Point(107, 215)
        Me.Chk_Cum_Report.Name = "Chk_Cum_Report"
        Me.Chk_Cum_Report.Size = New System.Drawing.Size(190, 24)
        Me.Chk_Cum_Report.TabIndex = 32
        Me.Chk_Cum_Report.Text = "Total cumulé"
        Me.Chk_Cum_Report.UseVisualStyleBackColor = False
        '
        'chk_Repartition_Report
        '
        Me.chk_Repartition_Report.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_Repartition_Report.BackColor = System.Drawing.Color.Transparent
        Me.chk_Repartition_Report.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Repartition_Report.Location = New System.Drawing.Point(7, 239)
        Me.chk_Repartition_Report.Name = "chk_Repartition_Report"
        Me.chk_Repartition_Report.Size = New System.Drawing.Size(92, 24)
        Me.chk_Repartition_Report.TabIndex = 33
        Me.chk_Repartition_Report.Text = "Répartition"
        Me.chk_Repartition_Report.UseVisualStyleBackColor = False
        '
        'Chk_Sum_Report
        '
        Me.Chk_Sum_Report.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Chk_Sum_Report.BackColor = System.Drawing.Color.Transparent
        Me.Chk_Sum_Report.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Chk_Sum_Report.Location = New System.Drawing.Point(7, 215)
        Me.Chk_Sum_Report.Name = "Chk_Sum_Report"
        Me.Chk_Sum_Report.Size = New System.Drawing.Size(92, 24)
        Me.Chk_Sum_Report.TabIndex = 31
        Me.Chk_Sum_Report.Text = "Total"
        Me.Chk_Sum_Report.UseVisualStyleBackColor = False
        '
        'chk_Score_Report
        '
        Me.chk_Score_Report.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_Score_Report.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Score_Report.Location = New System.Drawing.Point(107, 215)
        Me.chk_Score_Report.Name = "chk_Score_Report"
        Me.chk_Score_Report.Size = New System.Drawing.Size(88, 24)
        Me.chk_Score_Report.TabIndex = 38
        Me.chk_Score_Report.Text = "Tendances"
        '
        'CtlPanelAxeCube
        '
        Me.Controls.Add(Me.chk_Score_Report)
        Me.Controls.Add(Me.chk_RepartitionCum_Report)
        Me.Controls.Add(Me.Chk_Cum_Report)
        Me.Controls.Add(Me.chk_Repartition_Report)
        Me.Controls.Add(Me.Chk_Sum_Report)
        Me.Name = "CtlPanelAxeCube"
        Me.Size = New System.Drawing.Size(325, 268)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Chk_Cum_Report As CheckBox
    Public WithEvents chk_RepartitionCum_Report As CheckBox
    Public WithEvents chk_Repartition_Report As CheckBox
    Public WithEvents Chk_Sum_Report As CheckBox
    Public WithEvents chk_Score_Report As CheckBox
End Class
