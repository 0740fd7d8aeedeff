' Shows the field groups and fields from two data tables as a checkable tree and writes the user's
' ticks back into the field table when OK closes the form. Callers assign _dt_Champ and
' _dt_Champ_Groupe, then call Formulaire_Configurer before showing the form. On closing, the OK
' path saves through Formulaire_Enregistrer and returns DialogResult.OK only when some Checked
' value changed; otherwise it returns Abort. A node Tag of "groupe" marks group nodes, and both
' the tree build and the save walk rely on that mark.
Imports System.ComponentModel
Imports ReflexClient.Common
Imports CalreVo.Kernel

Public Class frmPickerChamp
    Public _dt_Champ As dsListeConfig.dtListeChampDataTable
    Public _dt_Champ_Groupe As dsListeConfig.dtListeGroupeDataTable
    ''' <summary>
    ''' Set by the OK button. OnClosing reads it to choose between saving and aborting.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Liste_Modifiee As Boolean = False
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As New ToolTip

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Placez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()

    End Sub

    Private Sub Formulaire_Initialiser()
        Formulaire_Localiser()
    End Sub

    ''' <summary>
    ''' Both public tables must already be set, because the tree build reads them. Passing an empty
    ''' group name loads the root level, whose groups have a null or empty parent.
    ''' </summary>
    Public Sub Formulaire_Configurer()
        CalreVo.Kernel.SystemTools.FitFormInScreen(Me)
        Champ_Charger_Groupe(Me.tvw_Champs.Nodes, "")
        tvw_Champs.ExpandAll()
        ' Disabled after the build, so OK becomes usable only after a later check change in the
        ' tree.
        btn_OK.Enabled = False
    End Sub

    Private Sub Formulaire_Localiser()
        lbl_Titre.Text = g_Local.GetText(IdRes, "_#0817", "Sélecteur de champs")
        btn_OK.Text = g_Local.GetText(IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(IdRes, "_#0426", "Annuler")
    End Sub

    Private Sub frmPickerChamp_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        tvw_Champs.Focus()
        If Me.tvw_Champs.Nodes.Count > 0 Then
            tvw_Champs.SelectedNode = Me.tvw_Champs.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Escape leaves _Btn_OK_clic false, so the close ends with Abort.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        If _Btn_OK_clic Then
            If Formulaire_Enregistrer() Then
                ' With a valid selection and no changed tick, the result is Abort, so callers can
                ' skip reloading.
                Me.DialogResult = IIf(_Liste_Modifiee, DialogResult.OK, DialogResult.Abort)
            Else
                ' Keeps the form open when no field is checked. The flag is cleared so that a
                ' later Cancel or Escape aborts instead of saving.
                e.Cancel = True
                _Btn_OK_clic = False
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

    ' Construit l'arbre des groupes et des champs
    Private Sub Champ_Charger_Groupe(ByVal p_ColNodes As System.Windows.Forms.TreeNodeCollection, ByVal p_GroupName As String)

        ' Single quotes are doubled for the filter syntax, so a group named A'B is matched as
        ' 'A''B'.
        Dim l_ListeGroupe() As dsListeConfig.dtListeGroupeRow = _dt_Champ_Groupe.Select(String.Concat("isnull(parentname,'')='", p_GroupName.Replace("'", "''"), "'"), "position")
        ' Only rows with GridEnabled set are offered, in PickerPosition order.
        Dim l_ListeChamp() As dsListeConfig.dtListeChampRow = _dt_Champ.Select(String.Concat("isnull(groupname,'')='", p_GroupName.Replace("'", "''"), "' AND GridEnabled=True"), "PickerPosition")

        'Ajout des Groupes
        Dim l_Groupe As dsListeConfig.dtListeGroupeRow
        Dim l_Champ As dsListeConfig.dtListeChampRow
        Dim l_Node As TreeNode

        For Each l_Groupe In l_ListeGroupe
            l_Node = p_ColNodes.Add(l_Groupe.GroupName, l_Groupe.LongName)
            l_Node.Tag = "groupe"

            'recherche recurcive
            Champ_Charger_Groupe(l_Node.Nodes, l_Groupe.GroupName)

            ' Empty groups are pruned after recursion, including groups whose subgroups were all
            ' pruned.
            If l_Node.Nodes.Count = 0 Then
                p_ColNodes.Remove(l_Node)
            End If
        Next

        'Ajout des champs
        For Each l_Champ In l_ListeChamp
            ' The node key is the FieldName, which the save walk uses to find the row again.
            l_Node = p_ColNodes.Add(l_Champ.FieldName, l_Champ.LongName)
            l_Node.Tag = ""

            If l_Champ.Checked Then
                tvw_Champs.CheckNode(l_Node)
            Else
                tvw_Champs.UncheckNode(l_Node)
            End If
        Next
    End Sub

    ' Garde la nouvelle liste et vérifie si modifs
    Public Function Formulaire_Enregistrer() As Boolean
        ' Reset so the flag reflects only this save.
        _Liste_Modifiee = False

        If tvw_Champs.GetNodeCheckedCount = 0 Then
            MsgBox(g_Local.GetText(IdRes, "_#0818", "Vous devez sélectionner au moins 1 champ."), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        Champ_Parcourir_Groupe(Me.tvw_Champs.Nodes)

        Return True
    End Function

    Private Sub Champ_Parcourir_Groupe(ByVal p_ColNodes As System.Windows.Forms.TreeNodeCollection)

        Dim l_Node As TreeNode
        For Each l_Node In p_ColNodes
            ' Field nodes carry an empty Tag, so every node not marked as a group is treated as a
            ' field.
            If l_Node.Tag = "groupe" Then
                Champ_Parcourir_Groupe(l_Node.Nodes)
            Else
                Dim l_IsCheck As Boolean = tvw_Champs.IsNodeChecked(l_Node)
                ' Looks up the row by the node key set during the build.
                Dim l_Champ As dsListeConfig.dtListeChampRow = _dt_Champ.FindByFieldName(l_Node.Name)

                If l_Champ.Checked <> l_IsCheck Then
                    l_Champ.Checked = l_IsCheck
                    _Liste_Modifiee = True
                End If
            End If
        Next

    End Sub

#Region " Treeview "

    Private Sub tvw_aftercheck(sender As Object, e As TreeViewEventArgs) Handles tvw_Champs.AfterCheck
        btn_OK.Enabled = True
    End Sub

    Private Sub tvw_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tvw_Champs.KeyDown
        If e.KeyCode = Keys.Escape Then
            btn_Annuler_Click(Me, New System.EventArgs)
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter takes the same path as clicking OK, including the check that at least one
            ' field is selected.
            btn_Ok_Click(Me, New System.EventArgs)
        End If
    End Sub
#End Region

#Region " Boutons "
    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_OK_clic = False
        Me.Close()
    End Sub
#End Region

End Class
