<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDialogBase
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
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

	Friend WithEvents btn_OK As System.Windows.Forms.Button
	Friend WithEvents chk_Actif As CalreVo.Controls.VSCheckBox
	Friend WithEvents txt_Nom_base As CalreVo.Controls.VSTextBox
	Friend WithEvents txt_Nom_machine As CalreVo.Controls.VSTextBox
	Friend WithEvents txt_Id_session_sync As CalreVo.Controls.VSTextBox
	Friend WithEvents txt_Nom_proprietaire As CalreVo.Controls.VSTextBox
	Friend WithEvents dat_date_session_sync As CalreVo.Controls.VSDateTimeBox
	Friend WithEvents chk_Sync_a_distance As CalreVo.Controls.VSCheckBox
	Friend WithEvents btn_Annuler As System.Windows.Forms.Button
	Friend WithEvents dat_date_dern_sync_cube As CalreVo.Controls.VSDateTimeBox
	Friend WithEvents txt_host_sync_cube As CalreVo.Controls.VSTextBox
	Friend WithEvents txt_num_version_rfx As CalreVo.Controls.VSTextBox
	Friend WithEvents txt_id_env As CalreVo.Controls.VSTextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.btn_OK = New System.Windows.Forms.Button()
		Me.txt_Nom_base = New CalreVo.Controls.VSTextBox()
		Me.txt_Nom_machine = New CalreVo.Controls.VSTextBox()
		Me.txt_Id_session_sync = New CalreVo.Controls.VSTextBox()
		Me.txt_Nom_proprietaire = New CalreVo.Controls.VSTextBox()
		Me.chk_Actif = New CalreVo.Controls.VSCheckBox()
		Me.dat_date_session_sync = New CalreVo.Controls.VSDateTimeBox()
		Me.chk_Sync_a_distance = New CalreVo.Controls.VSCheckBox()
		Me.btn_Annuler = New System.Windows.Forms.Button()
		Me.dat_date_dern_sync_cube = New CalreVo.Controls.VSDateTimeBox()
		Me.txt_host_sync_cube = New CalreVo.Controls.VSTextBox()
		Me.txt_num_version_rfx = New CalreVo.Controls.VSTextBox()
		Me.txt_id_env = New CalreVo.Controls.VSTextBox()
		Me.SuspendLayout()
		'
		'btn_OK
		'
		Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_OK.BackColor = System.Drawing.SystemColors.Control
		Me.btn_OK.Cursor = System.Windows.Forms.Cursors.Hand
		Me.btn_OK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btn_OK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btn_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.btn_OK.Location = New System.Drawing.Point(251, 379)
		Me.btn_OK.Name = "btn_OK"
		Me.btn_OK.Size = New System.Drawing.Size(75, 23)
		Me.btn_OK.TabIndex = 7
		Me.btn_OK.Text = "OK"
		Me.btn_OK.UseVisualStyleBackColor = False
		'
		'txt_Nom_base
		'
		Me.txt_Nom_base.Autoscaling = True
		Me.txt_Nom_base.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_Nom_base.BoxWidth = 140
		Me.txt_Nom_base.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_Nom_base.LabelText = "Nom de la base"
		Me.txt_Nom_base.Location = New System.Drawing.Point(8, 72)
		Me.txt_Nom_base.MinValue = -2147483648
		Me.txt_Nom_base.Name = "txt_Nom_base"
		Me.txt_Nom_base.ReadOnly = True
		Me.txt_Nom_base.Size = New System.Drawing.Size(376, 20)
		Me.txt_Nom_base.TabIndex = 2
		'
		'txt_Nom_machine
		'
		Me.txt_Nom_machine.Autoscaling = True
		Me.txt_Nom_machine.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_Nom_machine.BoxWidth = 140
		Me.txt_Nom_machine.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_Nom_machine.LabelText = "Nom de la machine"
		Me.txt_Nom_machine.Location = New System.Drawing.Point(8, 8)
		Me.txt_Nom_machine.MinValue = -2147483648
		Me.txt_Nom_machine.Name = "txt_Nom_machine"
		Me.txt_Nom_machine.Size = New System.Drawing.Size(376, 20)
		Me.txt_Nom_machine.TabIndex = 0
		'
		'txt_Id_session_sync
		'
		Me.txt_Id_session_sync.Autoscaling = True
		Me.txt_Id_session_sync.BoxDataType = CalreVo.Controls.eTextBoxDataType.Integer
		Me.txt_Id_session_sync.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_Id_session_sync.BoxWidth = 140
		Me.txt_Id_session_sync.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_Id_session_sync.LabelText = "Id dernière session"
		Me.txt_Id_session_sync.Location = New System.Drawing.Point(8, 244)
		Me.txt_Id_session_sync.MinValue = -2147483648
		Me.txt_Id_session_sync.Name = "txt_Id_session_sync"
		Me.txt_Id_session_sync.ReadOnly = True
		Me.txt_Id_session_sync.Size = New System.Drawing.Size(376, 20)
		Me.txt_Id_session_sync.TabIndex = 5
		'
		'txt_Nom_proprietaire
		'
		Me.txt_Nom_proprietaire.Autoscaling = True
		Me.txt_Nom_proprietaire.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_Nom_proprietaire.BoxWidth = 140
		Me.txt_Nom_proprietaire.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_Nom_proprietaire.LabelText = "Nom de l'utilisateur"
		Me.txt_Nom_proprietaire.Location = New System.Drawing.Point(8, 40)
		Me.txt_Nom_proprietaire.MinValue = -2147483648
		Me.txt_Nom_proprietaire.Name = "txt_Nom_proprietaire"
		Me.txt_Nom_proprietaire.Size = New System.Drawing.Size(376, 20)
		Me.txt_Nom_proprietaire.TabIndex = 1
		'
		'chk_Actif
		'
		Me.chk_Actif.ImageList = Nothing
		Me.chk_Actif.LabelText = "Base active"
		Me.chk_Actif.Location = New System.Drawing.Point(8, 180)
		Me.chk_Actif.Name = "chk_Actif"
		Me.chk_Actif.RbtnButtonEnabled = False
		Me.chk_Actif.Size = New System.Drawing.Size(200, 16)
		Me.chk_Actif.TabIndex = 3
		'
		'dat_date_session_sync
		'
		Me.dat_date_session_sync.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.Date
		Me.dat_date_session_sync.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.dat_date_session_sync.BoxTime = New Date(CType(0, Long))
		Me.dat_date_session_sync.BoxWidth = 82
		Me.dat_date_session_sync.Controle_Reference = Nothing
		Me.dat_date_session_sync.Creneau = CType(30, Short)
		Me.dat_date_session_sync.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dat_date_session_sync.LabelText = "Date dernière session"
		Me.dat_date_session_sync.Location = New System.Drawing.Point(8, 276)
		Me.dat_date_session_sync.Name = "dat_date_session_sync"
		Me.dat_date_session_sync.ReadOnly = True
		Me.dat_date_session_sync.Size = New System.Drawing.Size(396, 20)
		Me.dat_date_session_sync.TabIndex = 6
		Me.dat_date_session_sync.TimeBtnVisible = True
		'
		'chk_Sync_a_distance
		'
		Me.chk_Sync_a_distance.ImageList = Nothing
		Me.chk_Sync_a_distance.LabelText = "Base autorisée à se synchroniser"
		Me.chk_Sync_a_distance.Location = New System.Drawing.Point(8, 212)
		Me.chk_Sync_a_distance.Name = "chk_Sync_a_distance"
		Me.chk_Sync_a_distance.RbtnButtonEnabled = False
		Me.chk_Sync_a_distance.Size = New System.Drawing.Size(200, 16)
		Me.chk_Sync_a_distance.TabIndex = 4
		'
		'btn_Annuler
		'
		Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btn_Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn_Annuler.Location = New System.Drawing.Point(331, 379)
		Me.btn_Annuler.Name = "btn_Annuler"
		Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
		Me.btn_Annuler.TabIndex = 56
		Me.btn_Annuler.Text = "Annuler"
		'
		'dat_date_dern_sync_cube
		'
		Me.dat_date_dern_sync_cube.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.Date
		Me.dat_date_dern_sync_cube.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.dat_date_dern_sync_cube.BoxTime = New Date(CType(0, Long))
		Me.dat_date_dern_sync_cube.BoxWidth = 82
		Me.dat_date_dern_sync_cube.Controle_Reference = Nothing
		Me.dat_date_dern_sync_cube.Creneau = CType(30, Short)
		Me.dat_date_dern_sync_cube.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dat_date_dern_sync_cube.LabelText = "xxx"
		Me.dat_date_dern_sync_cube.Location = New System.Drawing.Point(8, 310)
		Me.dat_date_dern_sync_cube.Name = "dat_date_dern_sync_cube"
		Me.dat_date_dern_sync_cube.ReadOnly = True
		Me.dat_date_dern_sync_cube.Size = New System.Drawing.Size(396, 20)
		Me.dat_date_dern_sync_cube.TabIndex = 57
		Me.dat_date_dern_sync_cube.TimeBtnVisible = True
		'
		'txt_host_sync_cube
		'
		Me.txt_host_sync_cube.Autoscaling = True
		Me.txt_host_sync_cube.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_host_sync_cube.BoxWidth = 140
		Me.txt_host_sync_cube.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_host_sync_cube.LabelText = "xxx"
		Me.txt_host_sync_cube.Location = New System.Drawing.Point(8, 344)
		Me.txt_host_sync_cube.MaxLength = 32767
		Me.txt_host_sync_cube.MinValue = -2147483648
		Me.txt_host_sync_cube.Name = "txt_host_sync_cube"
		Me.txt_host_sync_cube.ReadOnly = True
		Me.txt_host_sync_cube.Size = New System.Drawing.Size(376, 20)
		Me.txt_host_sync_cube.TabIndex = 58
		'
		'txt_num_version_rfx
		'
		Me.txt_num_version_rfx.Autoscaling = True
		Me.txt_num_version_rfx.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_num_version_rfx.BoxWidth = 140
		Me.txt_num_version_rfx.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_num_version_rfx.LabelText = "xxx"
		Me.txt_num_version_rfx.Location = New System.Drawing.Point(8, 144)
		Me.txt_num_version_rfx.MaxLength = 32767
		Me.txt_num_version_rfx.MinValue = -2147483648
		Me.txt_num_version_rfx.Name = "txt_num_version_rfx"
		Me.txt_num_version_rfx.ReadOnly = True
		Me.txt_num_version_rfx.Size = New System.Drawing.Size(376, 20)
		Me.txt_num_version_rfx.TabIndex = 59
		'
		'txt_id_env
		'
		Me.txt_id_env.Autoscaling = True
		Me.txt_id_env.BoxDataType = CalreVo.Controls.eTextBoxDataType.Integer
		Me.txt_id_env.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
		Me.txt_id_env.BoxWidth = 140
		Me.txt_id_env.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_id_env.LabelText = "Environnement unique"
		Me.txt_id_env.Location = New System.Drawing.Point(8, 108)
		Me.txt_id_env.MinValue = -2147483648
		Me.txt_id_env.Name = "txt_id_env"
		Me.txt_id_env.ReadOnly = True
		Me.txt_id_env.Size = New System.Drawing.Size(376, 20)
		Me.txt_id_env.TabIndex = 60
		'
		'frmDialogBase
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.NavajoWhite
		Me.ClientSize = New System.Drawing.Size(413, 411)
		Me.Controls.Add(Me.txt_id_env)
		Me.Controls.Add(Me.txt_num_version_rfx)
		Me.Controls.Add(Me.txt_host_sync_cube)
		Me.Controls.Add(Me.dat_date_dern_sync_cube)
		Me.Controls.Add(Me.btn_Annuler)
		Me.Controls.Add(Me.chk_Sync_a_distance)
		Me.Controls.Add(Me.dat_date_session_sync)
		Me.Controls.Add(Me.chk_Actif)
		Me.Controls.Add(Me.txt_Nom_base)
		Me.Controls.Add(Me.btn_OK)
		Me.Controls.Add(Me.txt_Nom_machine)
		Me.Controls.Add(Me.txt_Id_session_sync)
		Me.Controls.Add(Me.txt_Nom_proprietaire)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDialogBase"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Base"
		Me.ResumeLayout(False)

	End Sub
End Class
