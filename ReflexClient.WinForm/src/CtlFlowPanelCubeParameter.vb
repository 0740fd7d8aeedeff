' Shows one checkbox-plus-text row per cube parameter so the user can switch each parameter on and
' give it a label, and moves those values between the rows, an environment key store reached
' through a claAppCubeAbstract, and an ERP base. Charger_Controles builds the rows for a source
' type and has to run first, because every other method finds a row by its "…Actif" key and skips
' keys that have no row. Charger_Configuration then fills the rows from the store and keeps the
' cube object that Sauver_Configuration later writes through. Charger_Parametres_Depuis_ERP fills
' in only the rows that are still unchecked, and Changed reports whether any row was edited since
' it was last loaded or saved.
Imports ReflexClient.AppLayer

''' <summary>Control special de parametre des cubes</summary>
''' <remarks>Added 14/12/2017</remarks>
Public Class CtlFlowPanelCubeParameter
    Inherits FlowLayoutPanel
    ''' <summary>
    ''' Set only by Charger_Configuration and used by both the read and write helpers, so
    ''' Sauver_Configuration depends on Charger_Configuration having run first.
    ''' </summary>
    Private _App_cube As claAppCubeAbstract
    ''' <summary>
    ''' Remembered by Charger_Controles so that Sauver_Configuration writes the same set of keys
    ''' that was displayed.
    ''' </summary>
    Private _Type_Source As String

    ''' <summary>
    ''' True as soon as one row reports Changed; an empty panel yields False. Rows are reset to
    ''' unchanged by f_Configurer_Parametre and f_Sauver_Parametre.
    ''' </summary>
    Public ReadOnly Property Changed As Boolean
        Get
            ' The loop variable is typed as CtlPanelChkTextbox, so every child is cast to it; only
            ' f_Ajouter_Parametre adds children, and it adds only that type.
            For Each oPanelChkTextBox As CtlPanelChkTextbox In Me.Controls
                If oPanelChkTextBox.Changed Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>Constructeur</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.BorderStyle = BorderStyle.FixedSingle
        ' "prileza" and "fichier" list 64 rows (10 + 10 + 2 + 3 + 1 + 3 + 1 + 1 + 3 + 30), which
        ' needs scrolling. "prosper" lists 4.
        Me.AutoScroll = True
    End Sub

    ''' <summary>Efface la liste des parametres</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Public Sub Clear()
        ' Walks from the last index down because disposing a child control also removes it from
        ' this collection, which would shift the indices of an ascending loop.
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            Me.Controls(i).Dispose()
        Next
        ' Empties the collection of any child that disposing did not remove.
        Me.Controls.Clear()
    End Sub

    ''' <summary>Affiche les parametres en fonction de la source</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Public Sub Charger_Controles(ByVal p_Type_Source As String)

        ' Clearing first keeps a second call from duplicating rows or leaving the rows of the
        ' previous source type behind.
        Me.Clear()
        ' Stored before the Select so that an unknown source type is still remembered; that case
        ' leaves the panel empty and later saves write nothing.
        _Type_Source = p_Type_Source

        ' The case strings are compared exactly, so a value differing only in letter case matches
        ' no branch.
        Select Case _Type_Source
            Case "prileza", "fichier"
                For i = 1 To 10
                    ' Keys here are not padded: for i = 10 the key is
                    ' "ParametreFamilleStat10Actif", and %1 in the label text becomes 10.
                    f_Ajouter_Parametre(String.Format("ParametreFamilleStat{0}Actif", i), g_Local.GetText(IdRes, "_#1744", "Famille statistique %1", {i}))
                Next
                For i = 1 To 10
                    f_Ajouter_Parametre(String.Format("ParametreFamilleStatPF{0}Actif", i), g_Local.GetText(IdRes, "_#1745", "Famille statistique PF %1", {i}))
                Next
                For i = 1 To 2
                    f_Ajouter_Parametre(String.Format("ParametreFamilleStatAffret{0}Actif", i), g_Local.GetText(IdRes, "_#2078", "Famille statistique Affrètement %1", {i}))
                Next
                f_Ajouter_Parametre("ParametreClientNum1Actif", g_Local.GetText(IdRes, "_#1746", "Paramètre client %1", {1}))
                f_Ajouter_Parametre("ParametreClientNum2Actif", g_Local.GetText(IdRes, "_#1746", "Paramètre client %1", {2}))
                f_Ajouter_Parametre("ParametreClientNum3Actif", g_Local.GetText(IdRes, "_#1746", "Paramètre client %1", {3}))
                f_Ajouter_Parametre("ParametreEnteteCommandeActif", g_Local.GetText(IdRes, "_#1747", "Paramètre entête de commande"))
                f_Ajouter_Parametre("ParametreLigneCommande1Actif", g_Local.GetText(IdRes, "_#1748", "Paramètre ligne de commande %1", {1}))
                f_Ajouter_Parametre("ParametreLigneCommande2Actif", g_Local.GetText(IdRes, "_#1748", "Paramètre ligne de commande %1", {2}))
                f_Ajouter_Parametre("ParametreLigneCommande3Actif", g_Local.GetText(IdRes, "_#1748", "Paramètre ligne de commande %1", {3}))
                f_Ajouter_Parametre("ParametreEnteteLivraisonActif", g_Local.GetText(IdRes, "_#2035", "Paramètre entête de livraison"))
                f_Ajouter_Parametre("ParametreEnteteCommandeAchActif", g_Local.GetText(IdRes, "_#1749", "Paramètre entête de commande d'achat"))
                f_Ajouter_Parametre("ParametreDevisNum1Actif", g_Local.GetText(IdRes, "_#1750", "Paramètre devis %1", {1}))
                f_Ajouter_Parametre("ParametreDevisNum2Actif", g_Local.GetText(IdRes, "_#1750", "Paramètre devis %1", {2}))
                f_Ajouter_Parametre("ParametreDevisNum3Actif", g_Local.GetText(IdRes, "_#1750", "Paramètre devis %1", {3}))
                For i = 1 To 30
                    ' The {0:00} format pads to two digits, so i = 7 gives
                    ' "ParametreDependanceProd07Actif"; Charger_Configuration,
                    ' Sauver_Configuration and the ERP loader build the key the same way,
                    ' otherwise the lookup would miss the row.
                    f_Ajouter_Parametre(String.Format("ParametreDependanceProd{0:00}Actif", i), g_Local.GetText(IdRes, "_#1751", "Production - Dépendance %1", {i}))
                Next
            ' For this source only the first four statistical families get rows; the other loaders
            ' skip the remaining keys because no row carries them.
            Case "prosper"
                For i = 1 To 4
                    f_Ajouter_Parametre(String.Format("ParametreFamilleStat{0}Actif", i), g_Local.GetText(IdRes, "_#1744", "Famille statistique %1", {i}))
                Next
        End Select

    End Sub

    ''' <summary>Chargement de la configuration</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Public Sub Charger_Configuration(ByVal p_App_Cube As claAppCubeAbstract)
        ' Kept for f_Configurer_Parametre and for later saves; the rows must already exist, since
        ' keys without a row are skipped.
        _App_cube = p_App_Cube
        ' Every key of the "prileza" list is tried whatever the source type; for "prosper" only
        ' FamilleStat1 to 4 find a row and get loaded.
        For i = 1 To 10
            f_Configurer_Parametre(String.Format("ParametreFamilleStat{0}Actif", i), String.Format("ParametreFamilleStat{0}Libelle", i))
        Next
        For i = 1 To 10
            f_Configurer_Parametre(String.Format("ParametreFamilleStatPF{0}Actif", i), String.Format("ParametreFamilleStatPF{0}Libelle", i))
        Next
        For i = 1 To 2
            f_Configurer_Parametre(String.Format("ParametreFamilleStatAffret{0}Actif", i), String.Format("ParametreFamilleStatAffret{0}Libelle", i))
        Next
        f_Configurer_Parametre("ParametreClientNum1Actif", "ParametreClientNum1Libelle")
        f_Configurer_Parametre("ParametreClientNum2Actif", "ParametreClientNum2Libelle")
        f_Configurer_Parametre("ParametreClientNum3Actif", "ParametreClientNum3Libelle")
        f_Configurer_Parametre("ParametreEnteteCommandeActif", "ParametreEnteteCommandeLibelle")
        f_Configurer_Parametre("ParametreLigneCommande1Actif", "ParametreLigneCommande1Libelle")
        f_Configurer_Parametre("ParametreLigneCommande2Actif", "ParametreLigneCommande2Libelle")
        f_Configurer_Parametre("ParametreLigneCommande3Actif", "ParametreLigneCommande3Libelle")
        f_Configurer_Parametre("ParametreEnteteLivraisonActif", "ParametreEnteteLivraisonLibelle")
        f_Configurer_Parametre("ParametreEnteteCommandeAchActif", "ParametreEnteteCommandeAchLibelle")
        f_Configurer_Parametre("ParametreDevisNum1Actif", "ParametreDevisNum1Libelle")
        f_Configurer_Parametre("ParametreDevisNum2Actif", "ParametreDevisNum2Libelle")
        f_Configurer_Parametre("ParametreDevisNum3Actif", "ParametreDevisNum3Libelle")
        For i = 1 To 30
            f_Configurer_Parametre(String.Format("ParametreDependanceProd{0:00}Actif", i), String.Format("ParametreDependanceProd{0:00}Libelle", i))
        Next
    End Sub

    ''' <summary>Sauvegarde la configuration</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Public Sub Sauver_Configuration()
        ' Uses the source type stored by Charger_Controles to write only the keys that set shows;
        ' f_Sauver_Parametre still checks that each row exists.
        Select Case _Type_Source
            Case "prileza", "fichier"
                For i = 1 To 10
                    f_Sauver_Parametre(String.Format("ParametreFamilleStat{0}Actif", i), String.Format("ParametreFamilleStat{0}Libelle", i))
                Next
                For i = 1 To 10
                    f_Sauver_Parametre(String.Format("ParametreFamilleStatPF{0}Actif", i), String.Format("ParametreFamilleStatPF{0}Libelle", i))
                Next
                For i = 1 To 2
                    f_Sauver_Parametre(String.Format("ParametreFamilleStatAffret{0}Actif", i), String.Format("ParametreFamilleStatAffret{0}Libelle", i))
                Next
                f_Sauver_Parametre("ParametreClientNum1Actif", "ParametreClientNum1Libelle")
                f_Sauver_Parametre("ParametreClientNum2Actif", "ParametreClientNum2Libelle")
                f_Sauver_Parametre("ParametreClientNum3Actif", "ParametreClientNum3Libelle")
                f_Sauver_Parametre("ParametreEnteteCommandeActif", "ParametreEnteteCommandeLibelle")
                f_Sauver_Parametre("ParametreLigneCommande1Actif", "ParametreLigneCommande1Libelle")
                f_Sauver_Parametre("ParametreLigneCommande2Actif", "ParametreLigneCommande2Libelle")
                f_Sauver_Parametre("ParametreLigneCommande3Actif", "ParametreLigneCommande3Libelle")
                f_Sauver_Parametre("ParametreEnteteLivraisonActif", "ParametreEnteteLivraisonLibelle")
                f_Sauver_Parametre("ParametreEnteteCommandeAchActif", "ParametreEnteteCommandeAchLibelle")
                f_Sauver_Parametre("ParametreDevisNum1Actif", "ParametreDevisNum1Libelle")
                f_Sauver_Parametre("ParametreDevisNum2Actif", "ParametreDevisNum2Libelle")
                f_Sauver_Parametre("ParametreDevisNum3Actif", "ParametreDevisNum3Libelle")
                For i = 1 To 30
                    f_Sauver_Parametre(String.Format("ParametreDependanceProd{0:00}Actif", i), String.Format("ParametreDependanceProd{0:00}Libelle", i))
                Next
            Case "prosper"
                For i = 1 To 4
                    f_Sauver_Parametre(String.Format("ParametreFamilleStat{0}Actif", i), String.Format("ParametreFamilleStat{0}Libelle", i))
                Next
        End Select
    End Sub

    ''' <summary>Met à jour la liste des paramètres depuis l'ERP</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Public Sub Charger_Parametres_Depuis_ERP(ByVal p_oBaseERP As AppLayer.claAppBaseCube)

        ' Runs the full key list regardless of source type; for a key with no row,
        ' f_Parametre_Est_Checke returns False, so the ERP is still asked, but f_Maj_Parametre
        ' then finds nothing to update.
        For i = 1 To 10
            f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, String.Format("ParametreFamilleStat{0}Actif", i), eParametreERP.FamilleStat, i)
        Next
        For i = 1 To 10
            f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, String.Format("ParametreFamilleStatPF{0}Actif", i), eParametreERP.FamilleStatPF, i)
        Next
        For i = 1 To 2
            f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, String.Format("ParametreFamilleStatAffret{0}Actif", i), eParametreERP.FamilleStatAffret, i)
        Next
        ' The separately numbered parameters have their own eParametreERP values, so they pass no
        ' index and p_Indice keeps its default of 0.
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreClientNum1Actif", eParametreERP.ClientNum1)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreClientNum2Actif", eParametreERP.ClientNum2)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreClientNum3Actif", eParametreERP.ClientNum3)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreEnteteCommandeActif", eParametreERP.EnteteCommande)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreLigneCommande1Actif", eParametreERP.LigneCommande1)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreLigneCommande2Actif", eParametreERP.LigneCommande2)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreLigneCommande3Actif", eParametreERP.LigneCommande3)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreEnteteLivraisonActif", eParametreERP.EnteteLivraison)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreEnteteCommandeAchActif", eParametreERP.EnteteCommandeAch)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreDevisNum1Actif", eParametreERP.DevisNum1)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreDevisNum2Actif", eParametreERP.DevisNum2)
        f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, "ParametreDevisNum3Actif", eParametreERP.DevisNum3)
        For i = 1 To 30
            f_Charger_1_Parametre_Depuis_ERP(p_oBaseERP, String.Format("ParametreDependanceProd{0:00}Actif", i), eParametreERP.DependanceProd, i)
        Next

    End Sub

    ''' <summary>Ajoute un parametre à la liste</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Private Sub f_Ajouter_Parametre(ByVal p_Key As Object, ByVal p_LabelText As String)
        ' Later lookups go through Controls.ContainsKey, which matches a control's Name, so the
        ' helpers only reach this row if p_Key ends up as that Name.
        Dim oControl As CtlPanelChkTextbox = New CtlPanelChkTextbox(p_Key)
        oControl.TextBox1.LabelText = p_LabelText
        Me.Controls.Add(oControl)
        ' A flow break after each row puts every parameter on its own line instead of wrapping
        ' several across the panel's width.
        Me.SetFlowBreak(oControl, True)
    End Sub

    ''' <summary>Initialise les valeurs des parametres depuis le fichier de config</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Private Sub f_Configurer_Parametre(ByVal p_CleActif As String, ByVal p_CleLibelle As String)
        ' Keys with no row for the current source type are ignored silently.
        If Me.Controls.ContainsKey(p_CleActif) Then
            Dim oControl As CtlPanelChkTextbox = Me.Controls(p_CleActif)
            ' Both the Actif and the Libelle value come from the store through _App_cube, so this
            ' fails if Charger_Configuration has not set it.
            oControl.CheckBox1.Checked = _App_cube.Registre_ReadKey_Env(p_CleActif, "False", False)
            oControl.TextBox1.BoxText = _App_cube.Registre_ReadKey_Env(p_CleLibelle, "", False)
            ' The text box can be edited only while its parameter is active, matching the loaded
            ' checkbox state.
            oControl.TextBox1.Enabled = oControl.CheckBox1.Checked
            ' Reset after the values are set, so that loading stored values does not count as a
            ' user edit in the Changed property.
            oControl.Changed = False
        End If
    End Sub

    ''' <summary>Sauvegarde 1 parametre dans le fichier de config</summary>
    ''' <remarks>Added 14/12/2017</remarks>
    Private Sub f_Sauver_Parametre(ByVal p_CleActif As String, ByVal p_CleLibelle As String)
        If Me.Controls.ContainsKey(p_CleActif) Then
            ' The cast is explicit here, while the other helpers rely on implicit conversion of
            ' the Controls item.
            Dim oControl As CtlPanelChkTextbox = DirectCast(Controls(p_CleActif), CtlPanelChkTextbox)
            ' Boolean.ToString writes "True" or "False", the same text form that
            ' f_Configurer_Parametre reads back.
            _App_cube.Registre_WriteKey_Env(p_CleActif, oControl.CheckBox1.Checked.ToString, False)
            _App_cube.Registre_WriteKey_Env(p_CleLibelle, oControl.TextBox1.BoxText, False)
            ' After saving, this row no longer counts toward the Changed property.
            oControl.Changed = False
        End If
    End Sub

    ''' <summary>Recuperation d'un parametre depuis l'erp</summary>
    ''' <remarks>
    ''' Added 13/12/2017
    ''' </remarks>
    Private Sub f_Charger_1_Parametre_Depuis_ERP(ByVal p_oBaseERP As AppLayer.claAppBaseCube, ByVal p_CleActif As String, ByVal p_ParametreERP As eParametreERP, Optional ByVal p_Indice As Integer = 0)
        ' A row the user has already checked keeps its own state and label, and only unchecked or
        ' missing rows are taken from the ERP.
        If Not f_Parametre_Est_Checke(p_CleActif) Then
            ' Get_Libelle_Parametre returns whether the ERP had a value; if it returns False the
            ' row is left untouched.
            If p_oBaseERP.Get_Libelle_Parametre(p_ParametreERP, p_Indice) Then
                ' ParametreActif and ParametreLibelle are read from the same ERP object right
                ' after the call returned True, so this read has to stay after that call.
                f_Maj_Parametre(p_CleActif, p_oBaseERP.ParametreActif, p_oBaseERP.ParametreLibelle)
            End If
        End If
    End Sub

    ''' <summary>Retourne l'etat du parametre dans la liste des parametres</summary>
    ''' <remarks>
    ''' Added 12/12/2017
    ''' </remarks>
    Private Function f_Parametre_Est_Checke(ByVal p_CleActif As String) As Boolean
        ' A key with no row counts as unchecked, which lets the ERP loader go on to
        ' f_Maj_Parametre, where the missing row is skipped.
        If Me.Controls.ContainsKey(p_CleActif) Then
            Return DirectCast(Controls(p_CleActif), CtlPanelChkTextbox).CheckBox1.Checked
        Else
            Return False
        End If
    End Function

    ''' <summary>Met à jour les parametres de la session courante</summary>
    ''' <remarks>
    ''' Added 12/12/2017
    ''' </remarks>
    Private Sub f_Maj_Parametre(ByVal p_CleActif As String, ByVal p_Actif As Boolean, ByVal p_Libelle As String)
        ' Unlike f_Configurer_Parametre, this does not set TextBox1.Enabled or reset Changed
        ' itself.
        If Me.Controls.ContainsKey(p_CleActif) Then
            Dim oControl As CtlPanelChkTextbox = Me.Controls(p_CleActif)
            ' p_Actif comes from the ERP and can uncheck the row as well as check it.
            oControl.CheckBox1.Checked = p_Actif
            oControl.TextBox1.BoxText = p_Libelle
        End If
    End Sub

End Class
