Partial Class VSDurationBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            If Not (objBinding Is Nothing) Then
                Try
                    RemoveHandler objBinding.Format, AddressOf Binding_Format
                    RemoveHandler objBinding.Parse, AddressOf Binding_Parse
                Catch
                End Try
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FirstValueBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents FirstUnitBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondUnitBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondValueBox As System.Windows.Forms.NumericUpDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.FirstValueBox = New System.Windows.Forms.NumericUpDown
        Me.SecondValueBox = New System.Windows.Forms.NumericUpDown
        Me.FirstUnitBox = New System.Windows.Forms.TextBox
        Me.SecondUnitBox = New System.Windows.Forms.TextBox
        CType(Me.FirstValueBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondValueBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FirstValueBox
        '
        Me.FirstValueBox.Location = New System.Drawing.Point(87, 8)
        Me.FirstValueBox.Name = "cstH"
        Me.FirstValueBox.Size = New System.Drawing.Size(63, 20)
        Me.FirstValueBox.TabIndex = 0
        Me.FirstValueBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Location = New System.Drawing.Point(229, 8)
        Me.SecondValueBox.Name = "cstM"
        Me.SecondValueBox.Size = New System.Drawing.Size(40, 20)
        Me.SecondValueBox.TabIndex = 1
        Me.SecondValueBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FirstUnitBox
        '
        Me.FirstUnitBox.Location = New System.Drawing.Point(169, 8)
        Me.FirstUnitBox.Name = "cstV1"
        Me.FirstUnitBox.ReadOnly = True
        Me.FirstUnitBox.Size = New System.Drawing.Size(54, 20)
        Me.FirstUnitBox.TabIndex = 2
        Me.FirstUnitBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SecondUnitBox
        '
        Me.SecondUnitBox.Location = New System.Drawing.Point(275, 8)
        Me.SecondUnitBox.Name = "cstV2"
        Me.SecondUnitBox.ReadOnly = True
        Me.SecondUnitBox.Size = New System.Drawing.Size(54, 20)
        Me.SecondUnitBox.TabIndex = 2
        Me.SecondUnitBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VSDurationBox
        '
        Me.Controls.Add(Me.SecondUnitBox)
        Me.Controls.Add(Me.FirstUnitBox)
        Me.Controls.Add(Me.SecondValueBox)
        Me.Controls.Add(Me.FirstValueBox)
        Me.Name = "cstBox"
        Me.Size = New System.Drawing.Size(332, 40)
        CType(Me.FirstValueBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondValueBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
