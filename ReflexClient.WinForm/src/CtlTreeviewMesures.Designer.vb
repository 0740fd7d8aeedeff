<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CtlTreeviewMesures
    Inherits CalreVo.Controls.VSTreeView

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlTreeviewMesures))
        Me.iml_Treeview = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'iml_Treeview
        '
        Me.iml_Treeview.ImageStream = CType(resources.GetObject("iml_Treeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_Treeview.TransparentColor = System.Drawing.Color.Transparent
        Me.iml_Treeview.Images.SetKeyName(0, "groupe_ferme_std.ico")
        Me.iml_Treeview.Images.SetKeyName(1, "groupe_ferme_spe.ico")
        Me.iml_Treeview.Images.SetKeyName(2, "groupe_ouvert_std.ico")
        Me.iml_Treeview.Images.SetKeyName(3, "groupe_ouvert_spe.ico")
        Me.iml_Treeview.Images.SetKeyName(4, "mesure_std.ico")
        Me.iml_Treeview.Images.SetKeyName(5, "mesure_spe.ico")
        Me.iml_Treeview.Images.SetKeyName(6, "calendrier_blanc_jours16.png")
        Me.iml_Treeview.Images.SetKeyName(7, "calendrier_jaune_jours16.png")
        '
        'CtlTreeviewMesures
        '
        Me.ImageIndex = 0
        Me.ImageList = Me.iml_Treeview
        Me.SelectedImageIndex = 0
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents iml_Treeview As ImageList
End Class
