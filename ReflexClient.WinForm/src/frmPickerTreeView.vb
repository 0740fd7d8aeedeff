' A picker dialog that shows a tree of codes, either cube categories plus time axes or list
' fields, built from the data tables the caller puts in the public fields. The caller sets those
' fields and then calls Formulaire_Configurer before showing the form. The tree is filled
' recursively from group rows, and groups left without children are dropped. A node's Tag tells
' groups ("groupe") from pickable leaves (""), and that rule drives both the OK button and
' validation. A valid choice fills _Code_Choisi and _Libelle_Choisi and sets DialogResult to OK,
' while Escape or cancel gives Abort.
Imports ReflexClient.Common
Imports System.Windows.Forms

Public Class frmPickerTreeView
    ''' <summary>
    ''' 0 loads categories and the time axes, and any other value loads list fields through the Case
    ''' Else branch.
    ''' </summary>
    Public _Contexte As Integer ' 0)Categorie 1)Champ
    Public _dt_Cat As dsCubeConfig.dtCubeCategorieDataTable
    Public _dt_Cat_Groupe As dsCubeSchema.dtCubeGroupeDataTable
    Public _dt_AxeTemporel As dsCubeConfig.dtCubeAxeTemporelDataTable
    Public _dt_Champ As dsListeConfig.dtListeChampDataTable
    Public _dt_Champ_Groupe As ReflexClient.Common.dsListeConfig.dtListeGroupeDataTable
    ''' <summary>
    ''' Field names listed here are left out of the tree for categories, time axes and fields alike,
    ''' matched against FieldName with Contains.
    ''' </summary>
    Public _tab_Cat_Tabou As New ArrayList
    ''' <summary>
    ''' Copied into _Code_Origine by Formulaire_Configurer and then cleared there. After a valid
    ''' selection it holds the chosen node's Name.
    ''' </summary>
    Public _Code_Choisi As String = ""
    Public _Libelle_Choisi As String = ""
    Public _Ajouter As Boolean = False

    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As New ToolTip()

    Private _CurrentRowSelected As Integer = -1
    Private _Code_Origine As String = ""

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub

    Private Sub Formulaire_Initialiser()
        'Initialiser tooltips
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        'Localiser libelle
        Formulaire_Localiser()

    End Sub

    ''' <summary>
    ''' Call this only after the public fields are set, because it reads _Contexte and the tables.
    ''' </summary>
    Public Sub Formulaire_Configurer()
        ' Pulls the form back inside the working area. For example, with Right at 1920, Left at
        ' 1700 and Width at 400, 2100 is more than 1920, so Left becomes 1520.
        Dim w As Rectangle = Screen.GetWorkingArea(Me.Location)
        If Me.Left + Me.Width > w.Right Then Me.Left = w.Right - Me.Width
        If Me.Top + Me.Height > w.Bottom Then Me.Top = w.Bottom - Me.Height

        _Code_Origine = _Code_Choisi

        ' Injecte un noeud initial
        tvw_ListeCodes.Nodes.Add("?", "< " & g_Local.GetText(Asy.IdRes, "_#0677", "Aucune") & " >").Tag = ""

        ' Charger le treeview
        Select Case _Contexte
            ' Time axes are added after the category tree, so their group comes last at the root.
            Case 0
                Cat_Charger_Groupe(tvw_ListeCodes.Nodes, "")
                Cat_Charger_Axes_Temporels()

            Case Else
                Champ_Charger_Groupe(tvw_ListeCodes.Nodes, "")
        End Select

        tvw_ListeCodes.ExpandAll()

        ' Cleared so that closing without a valid choice returns an empty code. OK stays disabled
        ' until AfterSelect lands on a leaf.
        _Code_Choisi = ""
        _Libelle_Choisi = ""
        btn_OK.Enabled = False

    End Sub

    Private Sub Formulaire_Localiser()
        lbl_Titre.Text = g_Local.GetText(Asy.IdRes, "_#0684", "Liste des données")
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0087", "Sélectionner")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")
    End Sub

    ''' <summary>
    ''' Each activation selects the first node, the "none" node, whose empty Tag enables OK through
    ''' AfterSelect.
    ''' </summary>
    Private Sub frmPickerTreeView_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        tvw_ListeCodes.Focus()
        tvw_ListeCodes.SelectedNode = tvw_ListeCodes.Nodes(0)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub

    ''' <summary>
    ''' Passing "" matches top-level groups whose parent name is null or empty. Each group is filled
    ''' recursively before it is checked, so a group with no enabled, non-excluded leaf at any depth
    ''' is removed.
    ''' </summary>
    Private Sub Cat_Charger_Groupe(p_ColNodes As TreeNodeCollection, p_GroupName As String)
        ' Apostrophes are doubled for the DataTable.Select expression, so "L'an" becomes "L''an".
        Dim lGroupFiltre As String = p_GroupName.Replace("'", "''")

        ' Chargement des Groupes
        For Each ligne_groupe As dsCubeSchema.dtCubeGroupeRow In _dt_Cat_Groupe.Select("isnull(parentname,'')='" + lGroupFiltre + "'", "position")
            Dim lNode As TreeNode = p_ColNodes.Add(ligne_groupe.GroupName, ligne_groupe.LongName)
            lNode.Tag = "groupe"
            Cat_Charger_Groupe(lNode.Nodes, ligne_groupe.GroupName)
            If lNode.Nodes.Count = 0 Then p_ColNodes.Remove(lNode)
        Next

        ' Chargement des categories du groupe
        For Each ligne_cat As dsCubeConfig.dtCubeCategorieRow In _dt_Cat.Select("isnull(groupname,'')='" + lGroupFiltre + "' AND FilterEnabled=True", "position")
            'Si non tabou
            If Not _tab_Cat_Tabou.Contains(ligne_cat.FieldName) Then
                Dim lNode As TreeNode = p_ColNodes.Add(ligne_cat.FieldName, ligne_cat.LongName)
                lNode.Tag = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' This group node is kept even if every time axis is excluded, because no empty check follows.
    ''' </summary>
    Private Sub Cat_Charger_Axes_Temporels()

        'Ajout d'un groupe pour les axes temporels
        Dim lNode As TreeNode = tvw_ListeCodes.Nodes.Add("axetemporel", g_Local.GetText(Asy.IdRes, "_#0622", "Axes des temps"))
        lNode.Tag = "groupe"

        For Each r As dsCubeConfig.dtCubeAxeTemporelRow In _dt_AxeTemporel.Rows
            'Si non tabou
            If Not _tab_Cat_Tabou.Contains(r.FieldName) Then
                Dim snode As TreeNode = lNode.Nodes.Add(r.FieldName, r.DisplayName)
                snode.Tag = ""
            End If
        Next

    End Sub

    ''' <summary>
    ''' Works the same way as Cat_Charger_Groupe, but fields are sorted by PickerPosition instead of
    ''' position.
    ''' </summary>
    Private Sub Champ_Charger_Groupe(p_ColNodes As TreeNodeCollection, p_GroupName As String)
        Dim lGroupFiltre As String = p_GroupName.Replace("'", "''")

        ' Chargement des Groupes
        For Each ligne_groupe As dsListeConfig.dtListeGroupeRow In _dt_Champ_Groupe.Select("isnull(parentname,'')='" + lGroupFiltre + "'", "position")
            Dim lNode As TreeNode = p_ColNodes.Add(ligne_groupe.GroupName, ligne_groupe.LongName)
            lNode.Tag = "groupe"
            Champ_Charger_Groupe(lNode.Nodes, ligne_groupe.GroupName)
            If lNode.Nodes.Count = 0 Then p_ColNodes.Remove(lNode)
        Next

        ' Chargement des Champs du groupe
        For Each ligne_champ As dsListeConfig.dtListeChampRow In _dt_Champ.Select("isnull(groupname,'')='" + lGroupFiltre + "' AND FilterEnabled=True", "PickerPosition")
            'Si non tabou
            If Not _tab_Cat_Tabou.Contains(ligne_champ.FieldName) Then
                Dim lNode As TreeNode = p_ColNodes.Add(ligne_champ.FieldName, ligne_champ.LongName)
                lNode.Tag = ""
            End If
        Next

    End Sub

    ''' <summary>
    ''' Tag is an Object, so .length is resolved late. "groupe" has length 6 and is rejected, while
    ''' leaves have "" and pass.
    ''' </summary>
    Private Function Codes_Valider_Selection() As Boolean
        If tvw_ListeCodes.SelectedNode Is Nothing Then Return False

        'Verifier que ce n'est pas un groupe
        If tvw_ListeCodes.SelectedNode.Tag.length > 0 Then
            Return False
        End If

        _Code_Choisi = tvw_ListeCodes.SelectedNode.Name
        _Libelle_Choisi = tvw_ListeCodes.SelectedNode.Text

        Return True
    End Function

    ''' <summary>
    ''' Uses the same leaf-or-group rule as Codes_Valider_Selection, so OK is enabled only when a
    ''' click would succeed.
    ''' </summary>
    Private Sub tvw_ListeCodes_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvw_ListeCodes.AfterSelect
        'Verifier que ce n'est pas un groupe
        If e.Node.Tag.length = 0 Then
            btn_OK.Enabled = True
        Else
            btn_OK.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a group does nothing, because validation fails inside btn_OK_Click.
    ''' </summary>
    Private Sub tvw_ListeCodes_NodeMouseDoubleClick1(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvw_ListeCodes.NodeMouseDoubleClick
        Call btn_OK_Click(Me, New EventArgs)
    End Sub

    Private Sub tvw_listecodes_KeyDown(sender As Object, e As KeyEventArgs) Handles tvw_ListeCodes.KeyDown
        If e.KeyCode = Keys.Escape Then
            Call btn_Annuler_Click(Me, New EventArgs)
        ElseIf e.KeyCode = Keys.Return Then
            Call btn_OK_Click(Me, New EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a modal form. When validation fails, the dialog stays open.
    ''' </summary>
    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        If Codes_Valider_Selection() Then Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub

End Class
