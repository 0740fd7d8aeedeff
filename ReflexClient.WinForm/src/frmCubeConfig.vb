' A modal settings dialog edits the display, row-limit, trend-indicator and external-measure
' options of a cube document and writes them back into that document. The caller constructs it,
' which localises the labels and fills the fixed combo lists, then calls Formulaire_Configurer to
' attach the bag, the owning frmCube and its document and copy the current settings into the
' controls. Closing runs OnClosing, which validates and saves the input, then reports which button
' was used through DialogResult. The external-measures tab verifies or imports an XLSX file
' through claAppCubeExternal and refreshes its buttons and status label through Source_Agencer
' after each change.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class frmCubeConfig

#Region " Variables membres "

  ''' <summary>
  ''' The bag, the document and the cube application object are null until Formulaire_Configurer
  ''' assigns them, so every method that reads them must run after that call.
  ''' </summary>
  Private _oBag As ReflexClient.Common.claBag
  Private _oDoc As ReflexClient.Common.claCubeDoc
  Private _AppCube As claAppCubeAbstract
  ''' <summary>
  ''' Stays False while Formulaire_Configurer fills the checkboxes, so their CheckedChanged handler
  ''' does not re-lay out the form mid-load; Formulaire_Agencer is then called once explicitly
  ''' before this flag is set.
  ''' </summary>
  Private _FormulaireCharge As Boolean = False
  Private _frmCube As frmCube
  ''' <summary>
  ''' Font-size choices keyed by point size (Int16), with the displayed text as the value; the three
  ''' dictionaries hold the same entries and each feeds one combo.
  ''' </summary>
  Private _dic_TitleFontSize As Dictionary(Of Int16, String)
  Private _dic_CellFontSize As Dictionary(Of Int16, String)
  Private _dic_ColumnAxisFontSize As Dictionary(Of Int16, String)
  Private _ScreenOffset As Point

  ''' <summary>
  ''' Record which button started the close so OnClosing can choose between saving, cancelling and
  ''' the DialogResult to return.
  ''' </summary>
  Private _Btn_OK_clic As Boolean = False
  Private _Btn_Appliquer_clic As Boolean = False
  Private _Btn_Escape_clic As Boolean = False
  ''' <summary>
  ''' Re-entrancy guard for trk_LargeurColonnes_ValueChanged, which sets the slider value itself and
  ''' would otherwise re-trigger its own handler.
  ''' </summary>
  Private _trk_LargeurColonnes_Drag As Boolean = False

  ''' <summary>
  ''' Progress window created for the duration of one verify or import run and disposed at its end.
  ''' </summary>
  Private _frmProg As frmProgression

#End Region
  ''' <summary>
  ''' Localisation and combo filling happen here because they need no document; everything tied to a
  ''' cube waits for Formulaire_Configurer.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    Formulaire_Initialiser()
  End Sub

#Region " Déclaration des gestionnaires d'événements du formulaire "
  ''' <summary>
  ''' Escape marks the close as a cancel so OnClosing skips validation and saving.
  ''' </summary>
  Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
    If e.KeyCode = System.Windows.Forms.Keys.Escape Then
      _Btn_Escape_clic = True
      Me.Close()
    End If
  End Sub

  ''' <summary>
  ''' Three outcomes: Escape returns Abort without saving; a successful save returns Retry for
  ''' "Fermer et Appliquer" or OK otherwise; a failed validation cancels the close and keeps the
  ''' dialog open.
  ''' </summary>
  Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
    If _Btn_Escape_clic = True Then
      Me.DialogResult = System.Windows.Forms.DialogResult.Abort
      Exit Sub
    End If
    ' The argument is True only when the close came from neither button, for example from the
    ' window's close box.
    If Me.Formulaire_Saisie_Enregistrer(Not _Btn_OK_clic AndAlso Not _Btn_Appliquer_clic) Then
      ' Retry tells the caller to apply the new settings; a plain OK, including a close-box close
      ' that saved, does not carry that request.
      Me.DialogResult = IIf(_Btn_Appliquer_clic, Windows.Forms.DialogResult.Retry, Windows.Forms.DialogResult.OK)
    Else
      ' Flags are cleared so a later close-box close is not mistaken for a button click.
      _Btn_OK_clic = False
      _Btn_Appliquer_clic = False
      e.Cancel = True
    End If
  End Sub

#End Region

#Region "Localisation du formulaire"
  ''' <summary>
  ''' Labels must be localised and the font and day-numbering lists filled before
  ''' Formulaire_Configurer selects items in them.
  ''' </summary>
  Private Sub Formulaire_Initialiser()
    Formulaire_Localiser()
    Formulaire_Charger_Combos()
  End Sub

  Private Sub Formulaire_Localiser()

    Me.Text = g_Local.GetText(IdRes, "_#0751", "Configuration du Cube")
    Me.ong_Options.Text = g_Local.GetText(IdRes, "_#0928", "Options")
    Me.grp_OptionsGen.Text = g_Local.GetText(IdRes, "_#0852", "Options générales d'affichage")
    Me.grp_OptionsConst.Text = g_Local.GetText(IdRes, "_#1207", "Options de construction du tableau")
    Me.grp_OptionsTop50.Text = g_Local.GetText(IdRes, "_#1550", "Limiter le nombre de lignes par niveau")
    Me.grp_AxeTemporel.Text = g_Local.GetText(IdRes, "_#0859", "Axe des temps")
    Me.chk_LargeurColonnes.Text = g_Local.GetText(IdRes, "_#1208", "Modifier la largeur des colonnes") & " :"
    Me.lbl_LargeurColonnes.Text = g_Local.GetText(IdRes, "_#1209", "pixels")
    Me.chk_FontSize.Text = g_Local.GetText(IdRes, "_#1210", "Modifier la taille de la police") & " :"
    Me.cbo_ColumnAxisFontSize.LabelText = g_Local.GetText(IdRes, "_#1211", "des titres du tableau")
    Me.cbo_CellFontSize.LabelText = g_Local.GetText(IdRes, "_#1212", "des cellules")
    Me.cbo_TitleFontSize.LabelText = g_Local.GetText(IdRes, "_#1213", "du titre de l'état")
    Me.chk_Classement.Text = g_Local.GetText(IdRes, "_#0853", "Colonne 'Classement'")
    ' The same resource text is reused for the three levels, with %1 replaced by the level number
    ' 1, 2 or 3.
    Me.chk_LimiterLignes_0.Text = g_Local.GetText(IdRes, "_#0854", "Limiter le nombre de lignes de niveau %1 à", "1") & " :"
    Me.chk_LimiterLignes_1.Text = g_Local.GetText(IdRes, "_#0854", "Limiter le nombre de lignes de niveau %1 à", "2") & " :"
    Me.chk_LimiterLignes_2.Text = g_Local.GetText(IdRes, "_#0854", "Limiter le nombre de lignes de niveau %1 à", "3") & " :"
    Me.lbl_Limite_NbLignes_0.Text = g_Local.GetText(IdRes, "_#0855", "lignes maximum")
    Me.lbl_Limite_NbLignes_1.Text = g_Local.GetText(IdRes, "_#0855", "lignes maximum")
    Me.lbl_Limite_NbLignes_2.Text = g_Local.GetText(IdRes, "_#0855", "lignes maximum")
    Me.chk_DecomposerAutres_0.Text = g_Local.GetText(IdRes, "_#1551", "Décomposer le sous-niveau de la ligne 'Autres'")
    Me.chk_DecomposerAutres_1.Text = g_Local.GetText(IdRes, "_#1551", "Décomposer le sous-niveau de la ligne 'Autres'")
    Me.chk_CacherDevises.Text = g_Local.GetText(IdRes, "_#1552", "Masquer les devises dans les cellules")
    Me.chk_CacherUnites.Text = g_Local.GetText(IdRes, "_#0856", "Masquer les unités dans les cellules (m², Tonnes, etc.)")
    Me.chk_ColorisationBarres.Text = g_Local.GetText(IdRes, "_#0857", "Dessiner des barres au lieu de coloriser les cellules")
    Me.chk_Graphique_IgnorerAutres.Text = g_Local.GetText(IdRes, "_#0858", "Ignorer la ligne 'Autres' dans les graphiques")
    Me.lbl_AxeTemporel.Text = g_Local.GetText(IdRes, "_#0860", "L'axe des temps est défini par") & " :"
    Me.lbl_NumJours.Text = g_Local.GetText(IdRes, "_#0861", "Les jours sont numérotés par") & " :"

    Me.lbl_exercice_1.Text = g_Local.GetText(IdRes, "_#0981", "Décalage exercice comptable") & " :"
    ' Builds the fiscal-year sentence from the spinner's current value; it is rebuilt on each
    ' ValueChanged.
    Me.Formulaire_Modif_Libelle_Exercice()

    'Onglet 'Configuration Tendance (scorecards)'
    Me.ong_Score.Text = g_Local.GetText(IdRes, "_#1553", "Indicateurs de tendance")
    Me.grp_ScoreLegendes.Text = g_Local.GetText(IdRes, "_#1554", "Légende des indicateurs graphiques de tendance")
    Me.grp_ScoreConfig.Text = g_Local.GetText(IdRes, "_#0557", "Configuration")
    Me.lbl_Score5.Text = g_Local.GetText(IdRes, "_#1555", "Forte hausse")
    Me.lbl_Score4.Text = g_Local.GetText(IdRes, "_#1556", "Légère hausse")
    Me.lbl_Score3.Text = g_Local.GetText(IdRes, "_#1557", "Stagne")
    Me.lbl_Score2.Text = g_Local.GetText(IdRes, "_#1558", "Légère baisse")
    Me.lbl_Score1.Text = g_Local.GetText(IdRes, "_#1559", "Forte baisse")
    Me.Lbl_PeriodeReference.Text = g_Local.GetText(IdRes, "_#1560", "Période de référence")
    Me.lbl_ScoreConfig.Text = g_Local.GetText(IdRes, "_#1561", "En cas de présence sur l'axe des colonnes des catégories 'Année' et 'Trimestre'  ou 'Année' et 'Mois' :")
    Me.rad_Score_CompPeriode.Text = g_Local.GetText(IdRes, "_#1562", "la tendance sera calculée en comparaison avec la période précédente")
    Me.rad_Score_CompAnnee.Text = g_Local.GetText(IdRes, "_#1563", "la tendance sera calculée en comparaison avec la même période de l'année précédente")


    'Onglet 'Mesures Externes'
    Me.ong_Externe.Text = g_Local.GetText(IdRes, "_#1955", "Mesures externes")
    Me.lbl_Externe.Text = g_Local.GetText(IdRes, "_#1956", "Il est possible d'intégrer dans un cube des mesures externes saisies dans un fichier Excel (XLSX).")
    Me.lbl_Externe.Text += vbNewLine + g_Local.GetText(IdRes, "_#1957", "Ces mesures peuvent être, par exemple, les objectifs des commerciaux.")
    Me.lbl_Externe_Sans_Licence.Text = g_Local.GetText(IdRes, "_#1952", "Vous ne disposez pas de la licence nécessaire à l'emploi des mesures externes.")
    Me.grp_Externe_Emplacement.Text = Space(8) + g_Local.GetText(IdRes, "_#1958", "Emplacement du fichier source %1", "XLSX")
    Me.rad_Externe_Defaut.Text = g_Local.GetText(IdRes, "_#1959", "Dans le dossier local des mesures externes") & " :"
    Me.rad_Externe_Fichier.Text = g_Local.GetText(IdRes, "_#1960", "Dans un autre dossier") & " :"
    Me.btn_Externe_Verifier.Text = g_Local.GetText(IdRes, "_#1961", "Vérifier la cohérence du fichier source")
    Me.btn_Externe_Importer.Text = g_Local.GetText(IdRes, "_#1962", "Importer les mesures externes")
    Me.btn_Externe_Ouvrir_Dossier_Sources.Text = g_Local.GetText(IdRes, "_#1963", "Ouvrir le dossier")
    Me.btn_Externe_Ouvrir_Fichier_Source.Text = g_Local.GetText(IdRes, "_#1964", "Ouvrir le fichier %1", "XLSX")
    Me.btn_Externe_Journal_Verif.Text = g_Local.GetText(IdRes, "_#1965", "Voir le journal")
    Me.btn_Externe_Journal_Import.Text = g_Local.GetText(IdRes, "_#1965", "Voir le journal")
    Me.lbl_Externe_Dernier_import.Text = String.Empty

    Me.btn_Fermer.Text = g_Local.GetText(IdRes, "_#0367", "Fermer")
    Me.btn_Appliquer.Text = g_Local.GetText(IdRes, "_#1298", "Fermer et Appliquer")



  End Sub

  ''' <summary>
  ''' Reads from the owning cube form's image list, so it can only run once _frmCube is set; image
  ''' indexes 0 to 5 go to pic_Score0 to pic_Score5 in order.
  ''' </summary>
  Private Sub Formulaire_Charger_Images()
    'Onglet 'Configuration Tendance (scorecards)'
    Me.pic_Score0.Image = _frmCube.iml_Scorecards.Images(0)
    Me.pic_Score1.Image = _frmCube.iml_Scorecards.Images(1)
    Me.pic_Score2.Image = _frmCube.iml_Scorecards.Images(2)
    Me.pic_Score3.Image = _frmCube.iml_Scorecards.Images(3)
    Me.pic_Score4.Image = _frmCube.iml_Scorecards.Images(4)
    Me.pic_Score5.Image = _frmCube.iml_Scorecards.Images(5)
  End Sub

  ''' <summary>
  ''' The title list is filled by hand, then copied entry by entry into the other two, so all three
  ''' combos offer 6 to 12 in steps of 1 and 14 to 24 in steps of 2.
  ''' </summary>
  Private Sub Formulaire_Charger_Combos()
    _dic_TitleFontSize = New Dictionary(Of Int16, String)
    _dic_CellFontSize = New Dictionary(Of Int16, String)
    _dic_ColumnAxisFontSize = New Dictionary(Of Int16, String)

    With _dic_TitleFontSize
      .Add(6, "6")
      .Add(7, "7")
      .Add(8, "8")
      .Add(9, "9")
      .Add(10, "10")
      .Add(11, "11")
      .Add(12, "12")
      .Add(14, "14")
      .Add(16, "16")
      .Add(18, "18")
      .Add(20, "20")
      .Add(22, "22")
      .Add(24, "24")
    End With
    For Each taillePolice As KeyValuePair(Of Int16, String) In _dic_TitleFontSize
      _dic_CellFontSize.Add(taillePolice.Key, taillePolice.Value)
      _dic_ColumnAxisFontSize.Add(taillePolice.Key, taillePolice.Value)
    Next

    ' A BindingSource over a dictionary enumerates KeyValuePair items, which is why ValueMember
    ' and DisplayMember are "Key" and "Value".
    Me.cbo_TitleFontSize.DataSource = New BindingSource(_dic_TitleFontSize, Nothing)
    Me.cbo_TitleFontSize.ValueMember = "Key"
    Me.cbo_TitleFontSize.DisplayMember = "Value"

    Me.cbo_CellFontSize.DataSource = New BindingSource(_dic_CellFontSize, Nothing)
    Me.cbo_CellFontSize.ValueMember = "Key"
    Me.cbo_CellFontSize.DisplayMember = "Value"

    Me.cbo_ColumnAxisFontSize.DataSource = New BindingSource(_dic_ColumnAxisFontSize, Nothing)
    Me.cbo_ColumnAxisFontSize.ValueMember = "Key"
    Me.cbo_ColumnAxisFontSize.DisplayMember = "Value"

    ' The item order is the stored value: Numerotation_Jours is saved as the selected index, 0 for
    ' year, 1 for month and 2 for week.
    Me.cbo_NumJours.Items.Add(g_Local.GetText(IdRes, "_#0595", "Année") + " (1-->366)")
    Me.cbo_NumJours.Items.Add(g_Local.GetText(IdRes, "_#0687", "Mois") + " (1-->31)")
    Me.cbo_NumJours.Items.Add(g_Local.GetText(IdRes, "_#0795", "Semaine") + " (" + g_Local.GetText(IdRes, "_#0849", "Lundi") + "-->" + g_Local.GetText(IdRes, "_#0850", "Dimanche") + ")")

  End Sub
#End Region

#Region "Configuration"
  ''' <summary>
  ''' Must be called once before the dialog is shown; it binds the form to the bag, cube form,
  ''' document and application object, then copies every setting into the controls. Returns True on
  ''' every path that completes.
  ''' </summary>
  Public Function Formulaire_Configurer(ByVal p_oBag As ReflexClient.Common.claBag, _
                                        ByVal p_frmCube As frmCube) As Boolean
    Formulaire_Configurer = True
    _oBag = p_oBag
    _frmCube = p_frmCube
    _oDoc = _frmCube.WinCube.Doc
    _AppCube = _frmCube.AppCube

    Formulaire_Charger_Images()
    AxeTemporel_Charger_Liste()

    'Récupération des réglages courants dans la config du cube
    With _oDoc.ConfigTableau
      ' A name missing from the list either throws or leaves SelectedValue empty; both cases fall
      ' back to the first time axis.
      Try
        Me.cbo_AxeTemporel.SelectedValue = .AxeTemporelName
      Catch ex As Exception
        Me.cbo_AxeTemporel.SelectedIndex = 0
      End Try
      If Me.cbo_AxeTemporel.SelectedValue Is Nothing Then
        Me.cbo_AxeTemporel.SelectedIndex = 0
      End If

      ' An out-of-range stored index falls back to index 1, the month numbering.
      Try
        Me.cbo_NumJours.SelectedIndex = .Numerotation_Jours
      Catch ex As Exception
        Me.cbo_NumJours.SelectedIndex = 1
      End Try
      If Me.cbo_NumJours.SelectedIndex = -1 Then
        Me.cbo_NumJours.SelectedIndex = 1
      End If

      ' -1 means no column width is set: the box is unchecked and the slider still shows 80 so
      ' enabling it starts from a sensible width.
      If .CellWidth = -1 Then
        Me.chk_LargeurColonnes.Checked = False
        Me.trk_LargeurColonnes.Value = 80
      Else
        Me.chk_LargeurColonnes.Checked = True
        Me.trk_LargeurColonnes.Value = .CellWidth
      End If
      ' The text box mirrors the slider; the slider handler keeps them in step afterwards.
      Me.txt_LargeurColonnes.Text = Me.trk_LargeurColonnes.Value


      ' -1 means no font override; the combos are then preset to 12 for the title and 8 for cells
      ' and column titles. CShort makes the value match the Int16 keys.
      If .TitleFontSize = -1 Then
        Me.chk_FontSize.Checked = False
        Try
          'Valeurs Défaut
          Me.cbo_TitleFontSize.SelectedValue = CShort(12)
        Catch ex As Exception
          Me.cbo_TitleFontSize.SelectedIndex = 0
        End Try
        Try
          Me.cbo_CellFontSize.SelectedValue = CShort(8)
        Catch ex As Exception
          Me.cbo_CellFontSize.SelectedIndex = 0
        End Try
        Try
          Me.cbo_ColumnAxisFontSize.SelectedValue = CShort(8)
        Catch ex As Exception
          Me.cbo_ColumnAxisFontSize.SelectedIndex = 0
        End Try
      Else
        Me.chk_FontSize.Checked = True
        Try
          Me.cbo_TitleFontSize.SelectedValue = .TitleFontSize
        Catch ex As Exception
          Me.cbo_TitleFontSize.SelectedIndex = 0
        End Try
        Try
          Me.cbo_ColumnAxisFontSize.SelectedValue = .ColumnAxisFontSize
        Catch ex As Exception
          Me.cbo_ColumnAxisFontSize.SelectedIndex = 0
        End Try
        Try
          Me.cbo_CellFontSize.SelectedValue = .CellFontSize
        Catch ex As Exception
          Me.cbo_CellFontSize.SelectedIndex = 0
        End Try
      End If
      ' A size absent from the lists leaves SelectedValue empty, so each combo falls back to its
      ' first entry, size 6.
      If Me.cbo_TitleFontSize.SelectedValue Is Nothing Then
        Me.cbo_TitleFontSize.SelectedIndex = 0
      End If
      If Me.cbo_ColumnAxisFontSize.SelectedValue Is Nothing Then
        Me.cbo_ColumnAxisFontSize.SelectedIndex = 0
      End If
      If Me.cbo_CellFontSize.SelectedValue Is Nothing Then
        Me.cbo_CellFontSize.SelectedIndex = 0
      End If

      Me.upd_Exercice_Mois.Value = .Exercice_Mois
      Me.chk_Classement.Checked = .Classement
      'Limiter les lignes
      Me.chk_LimiterLignes_0.Checked = .LimiterLignes
      Me.txt_Limite_NbLignes_0.BoxText = .Limite_NbLignes
      Me.chk_DecomposerAutres_0.Checked = .DecomposerAutres

      Me.chk_LimiterLignes_1.Checked = .LimiterLignes_1
      Me.txt_Limite_NbLignes_1.BoxText = .Limite_NbLignes_1
      Me.chk_DecomposerAutres_1.Checked = .DecomposerAutres_1

      Me.chk_LimiterLignes_2.Checked = .LimiterLignes_2
      Me.txt_Limite_NbLignes_2.BoxText = .Limite_NbLignes_2


      'Divers
      Me.chk_CacherDevises.Checked = .CacherDevises
      Me.chk_CacherUnites.Checked = .CacherUnites
      Me.chk_ColorisationBarres.Checked = .ColorisationBarres


      'Paramétrage graphique
      Me.chk_Graphique_IgnorerAutres.Checked = _oDoc.ConfigGraphique.IgnorerAutres

      'Paramétrage Scorecards
      Me.rad_Score_CompAnnee.Checked = .Score_CompAnnee
      Me.rad_Score_CompPeriode.Checked = Not .Score_CompAnnee

      ' Scores 2 and 3 are stored as negative thresholds and shown as positive numbers;
      ' Formulaire_Saisie_Enregistrer negates them again, so -10 stored shows as 10 and saves back
      ' as -10.
      Me.txt_Score2.BoxText = Math.Abs(.Score_Progression2)
      Me.txt_Score3.BoxText = Math.Abs(.Score_Progression3)
      Me.txt_Score4.BoxText = .Score_Progression4
      Me.txt_Score5.BoxText = .Score_Progression5
    End With

    'Initialisation des contrôles de saisie du fichier source des mesures externes
    'avec une liste de chemins potentiellement applicable et valide.
    Me.rad_Externe_Defaut.Checked = True
    ' Both path boxes start empty and are filled below only from the document's recorded sources,
    ' and only under the licence.
    Me.txt_Externe_Defaut.BoxText = String.Empty
    Me.txt_Externe_Fichier.BoxText = String.Empty

    'Est-ce une configuration pour le cube de sondages?
    If _oDoc.TypeCube = eTypeCube.Sondages Then

      ' A survey cube keeps only the options and trend tabs, so the external-measures tab is never
      ' shown for it.
      ongr_ConfigCube.TabPages.Clear()
      ongr_ConfigCube.TabPages.Add(ong_Options)
      ongr_ConfigCube.TabPages.Add(ong_Score)

    End If

    ' Without the option, the path controls stay disabled; Source_Agencer then disables the
    ' external-measure buttons as well.
    If _oBag.UserLicence.Option_Mesures_Externes Then
      Me.lbl_Externe_Sans_Licence.Visible = False
      Me.lbl_Externe_Dernier_import.Visible = True
      Me.rad_Externe_Defaut.Enabled = True
      Me.rad_Externe_Fichier.Enabled = True
      Me.txt_Externe_Defaut.Enabled = True
      Me.txt_Externe_Fichier.Enabled = True
      'Initialisation du fichier de mesures externes associé au modèle courant, s'il existe.
      If _oDoc.tab_sources.Count > 0 Then
        ' The first entry with a "filename" key fills the default-folder box and keeps the default
        ' radio; the first entry with a "filepath" key instead fills the other-folder box and
        ' selects that radio. Either ends the scan.
        For Each h_Source As Dictionary(Of String, String) In _oDoc.tab_sources
          If h_Source.TryGetValue("filename", Me.txt_Externe_Defaut.BoxText) Then Exit For
          If h_Source.TryGetValue("filepath", Me.txt_Externe_Fichier.BoxText) Then
            Me.rad_Externe_Fichier.Checked = True
            Exit For
          End If
        Next
      End If
    Else
      Me.lbl_Externe_Sans_Licence.Visible = True
      Me.lbl_Externe_Dernier_import.Visible = False
      Me.rad_Externe_Defaut.Enabled = False
      Me.rad_Externe_Fichier.Enabled = False
      Me.txt_Externe_Defaut.Enabled = False
      Me.txt_Externe_Fichier.Enabled = False
    End If


    ' Enable states are set from the values just loaded, and only then is _FormulaireCharge raised
    ' so later checkbox changes re-run the layout.
    Formulaire_Agencer()
    Source_Agencer()
    _FormulaireCharge = True

  End Function

  ''' <summary>
  ''' Writes the controls back into the document's table, chart and source settings. Nothing is
  ''' written when validation fails, and the method then returns False so OnClosing keeps the dialog
  ''' open.
  ''' </summary>
  Private Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
    If Me.Formulaire_Saisie_Valider() = False Then Return False

    'Enregistrement des réglages saisis dans la config du cube
    With _oDoc.ConfigTableau
      ' An unselected combo is forced to its first item so a value is always stored.
      If Me.cbo_AxeTemporel.SelectedIndex = -1 Then Me.cbo_AxeTemporel.SelectedIndex = 0
      If Me.cbo_NumJours.SelectedIndex = -1 Then Me.cbo_NumJours.SelectedIndex = 0
      .AxeTemporelName = Me.cbo_AxeTemporel.SelectedValueMember
      .Numerotation_Jours = Me.cbo_NumJours.SelectedIndex
      .Exercice_Mois = CInt(Me.upd_Exercice_Mois.Value)
      ' An unchecked box stores -1, the same "not set" marker Formulaire_Configurer reads back.
      If Me.chk_LargeurColonnes.Checked = True Then
        .CellWidth = Me.trk_LargeurColonnes.Value
      Else
        .CellWidth = -1
      End If
      ' The three sizes are stored together or all reset to -1, matching how they are loaded under
      ' one checkbox.
      If Me.chk_FontSize.Checked = True Then
        .TitleFontSize = Me.cbo_TitleFontSize.SelectedValue
        .ColumnAxisFontSize = Me.cbo_ColumnAxisFontSize.SelectedValue
        .CellFontSize = Me.cbo_CellFontSize.SelectedValue
      Else
        .TitleFontSize = -1
        .ColumnAxisFontSize = -1
        .CellFontSize = -1
      End If
      .Classement = Me.chk_Classement.Checked
      'Limiter les lignes
      .LimiterLignes = Me.chk_LimiterLignes_0.Checked
      .Limite_NbLignes = CInt(Me.txt_Limite_NbLignes_0.Text)
      ' Splitting the "Autres" row only applies when that level is limited, so the option is
      ' cleared in both the settings and the checkbox when it is not.
      If .LimiterLignes = True Then
        .DecomposerAutres = Me.chk_DecomposerAutres_0.Checked
      Else
        .DecomposerAutres = False
        Me.chk_DecomposerAutres_0.Checked = False
      End If

      .LimiterLignes_1 = Me.chk_LimiterLignes_1.Checked
      .Limite_NbLignes_1 = CInt(Me.txt_Limite_NbLignes_1.Text)
      If .LimiterLignes_1 = True Then
        .DecomposerAutres_1 = Me.chk_DecomposerAutres_1.Checked
      Else
        .DecomposerAutres_1 = False
        Me.chk_DecomposerAutres_1.Checked = False
      End If

      ' Level 3 has a row limit but no "Autres" split option.
      .LimiterLignes_2 = Me.chk_LimiterLignes_2.Checked
      .Limite_NbLignes_2 = CInt(Me.txt_Limite_NbLignes_2.Text)


      'Divers
      .CacherDevises = Me.chk_CacherDevises.Checked
      .CacherUnites = Me.chk_CacherUnites.Checked
      .ColorisationBarres = Me.chk_ColorisationBarres.Checked


      'Paramétrage graphique
      _oDoc.ConfigGraphique.IgnorerAutres = Me.chk_Graphique_IgnorerAutres.Checked

      'Paramétrage Scorecards
      .Score_CompAnnee = Me.rad_Score_CompAnnee.Checked
      ' Blank text counts as 0; any other value is negated before storing, so entering 5 stores
      ' -5.
      .Score_Progression2 = CInt(-If(String.IsNullOrWhiteSpace(Me.txt_Score2.Text), 0, CDbl(Me.txt_Score2.Text)))
      .Score_Progression3 = CInt(-If(String.IsNullOrWhiteSpace(Me.txt_Score3.Text), 0, CDbl(Me.txt_Score3.Text)))
      .Score_Progression4 = CInt(If(String.IsNullOrWhiteSpace(Me.txt_Score4.Text), 0, CDbl(Me.txt_Score4.Text)))
      .Score_Progression5 = Me.txt_Score5.Text
    End With

    Dim h_Source As Dictionary(Of String, String)

    ' The source list is rebuilt from scratch and holds at most one entry: a file name relative to
    ' the default folder, or a full path, each tagged as xlsx. Empty boxes leave the list empty.
    _oDoc.tab_sources.Clear()
    If Me.rad_Externe_Defaut.Checked Then
      If String.IsNullOrWhiteSpace(Me.txt_Externe_Defaut.BoxText) = False Then
        h_Source = New Dictionary(Of String, String)
        h_Source.Add("filetype", "xlsx")
        h_Source.Add("filename", Me.txt_Externe_Defaut.BoxText)
        _oDoc.tab_sources.Add(h_Source)
      End If
    Else
      If String.IsNullOrWhiteSpace(Me.txt_Externe_Fichier.BoxText) = False Then
        h_Source = New Dictionary(Of String, String)
        h_Source.Add("filetype", "xlsx")
        h_Source.Add("filepath", Me.txt_Externe_Fichier.BoxText)
        _oDoc.tab_sources.Add(h_Source)
      End If
    End If

    Return True
  End Function

  ''' <summary>
  ''' The thresholds must rise from 2 to 5 as displayed: score 2 above score 3, score 4 below score
  ''' 5, and score 3 and score 4 not both zero. For example 10, 2, 2, 10 passes, while 2, 10, 2, 10
  ''' fails because 2 is not above 10.
  ''' </summary>
  Private Function Formulaire_Saisie_Valider() As Boolean
    'Cohérence des indicateurs de tendance
    If Val(Me.txt_Score4.BoxText) < Val(Me.txt_Score5.BoxText) AndAlso _
    (Val(Me.txt_Score3.BoxText) <> 0 OrElse Val(Me.txt_Score4.BoxText) <> 0) AndAlso _
    Val(Me.txt_Score2.BoxText) > Val(Me.txt_Score3.BoxText) Then
      Return True
    Else
      MsgBox(g_Local.GetText(IdRes, "_#0752", "Les écarts en pourcentage entre les indicateurs ne sont pas cohérents"), MsgBoxStyle.Exclamation, Me.Text)
      Return False
    End If
  End Function

  ''' <summary>
  ''' Each option's input controls are enabled only while the checkbox that governs them is checked.
  ''' </summary>
  Private Sub Formulaire_Agencer()
    Me.trk_LargeurColonnes.Enabled = chk_LargeurColonnes.Checked
    Me.txt_LargeurColonnes.Enabled = chk_LargeurColonnes.Checked
    Me.lbl_LargeurColonnes.Enabled = chk_LargeurColonnes.Checked
    Me.cbo_TitleFontSize.Enabled = chk_FontSize.Checked
    Me.cbo_ColumnAxisFontSize.Enabled = chk_FontSize.Checked
    Me.cbo_CellFontSize.Enabled = chk_FontSize.Checked
    Me.txt_Limite_NbLignes_0.Enabled = chk_LimiterLignes_0.Checked
    Me.lbl_Limite_NbLignes_0.Enabled = chk_LimiterLignes_0.Checked
    Me.chk_DecomposerAutres_0.Enabled = chk_LimiterLignes_0.Checked
    Me.txt_Limite_NbLignes_1.Enabled = chk_LimiterLignes_1.Checked
    Me.lbl_Limite_NbLignes_1.Enabled = chk_LimiterLignes_1.Checked
    Me.chk_DecomposerAutres_1.Enabled = chk_LimiterLignes_1.Checked
    Me.txt_Limite_NbLignes_2.Enabled = chk_LimiterLignes_2.Checked
    Me.lbl_Limite_NbLignes_2.Enabled = chk_LimiterLignes_2.Checked
  End Sub

  ''' <summary>
  ''' The spinner is a month offset from January: 0 gives month 1, 3 gives month 4, so the year
  ''' starts on 1 April. A negative offset is counted back from the previous year, so -3 gives 13 -
  ''' 3 = 10 and the year starts on 1 October of the previous calendar year. The fixed year only
  ''' serves to format the month name.
  ''' </summary>
  Private Sub Formulaire_Modif_Libelle_Exercice()
    Dim val As Integer = CInt(Me.upd_Exercice_Mois.Value)
    Dim dt As Date
    If val >= 0 Then
      val = val + 1
      dt = New DateTime(2009, val, 1)
      Me.lbl_exercice_2.Text = g_Local.GetText(IdRes, "_#1036", "L'exercice débute au 1er %1 de l'année civile.", dt.ToString("MMMM"))
    Else
      val = 13 + val
      dt = New DateTime(2009, val, 1)
      Me.lbl_exercice_2.Text = g_Local.GetText(IdRes, "_#1037", "L'exercice débute au 1er %1 de l'année civile précédente.", dt.ToString("MMMM"))
    End If
  End Sub

  ''' <summary>
  ''' The time-axis choices come from the owning cube form's table, so SelectedValue is a field name
  ''' and the text shown is its display name.
  ''' </summary>
  Private Sub AxeTemporel_Charger_Liste()
    Dim cbo As VSComboBox = Me.cbo_AxeTemporel
    cbo.DataSource = _frmCube._dt_AxeTemporel
    cbo.ValueMember = "FieldName"
    cbo.DisplayMember = "DisplayName"
  End Sub

  ''' <summary>
  ''' In default mode the full path joins the external-measures folder and the entered name with a
  ''' backslash, and a blank name gives an empty string. In other-folder mode the box already holds
  ''' the full path.
  ''' </summary>
  Private Function Source_Get_Fichier_Source() As String
    If Me.rad_Externe_Defaut.Checked Then
      If String.IsNullOrWhiteSpace(Me.txt_Externe_Defaut.BoxText) Then
        Return String.Empty
      Else
        Return _AppCube.RepertoireMesuresExternes + "\" + Me.txt_Externe_Defaut.BoxText
      End If
    Else
      Return Me.txt_Externe_Fichier.BoxText
    End If
  End Function

  ''' <summary>
  ''' Gives the folder to open in Explorer. An invalid path in the other-folder box shows a message
  ''' and yields an empty string, which the caller treats as "no file chosen".
  ''' </summary>
  Private Function Source_Get_Dossier_Source() As String
    If Me.rad_Externe_Defaut.Checked Then
      Return _AppCube.RepertoireMesuresExternes
    Else
      If String.IsNullOrWhiteSpace(Me.txt_Externe_Fichier.BoxText) Then
        Return String.Empty
      Else
        Try
          Return Path.GetDirectoryName(Me.txt_Externe_Fichier.BoxText)
        Catch ex As Exception
          MsgBox(g_Local.GetText(IdRes, "_#1133", "Ce fichier n'existe pas.  Veuillez choisir un chemin valide."), MsgBoxStyle.Critical, Me.Text)
          Return String.Empty
        End Try
      End If
    End If
  End Function

  ''' <summary>
  ''' Returns False, after showing a message and focusing the file box, when no path is set or the
  ''' file does not exist; both verify/import and "open file" depend on this check first.
  ''' </summary>
  Private Function Source_Controler_Existance_Fichier_Source() As Boolean
    Dim h_text As String = Source_Get_Fichier_Source()
    If String.IsNullOrWhiteSpace(h_text) Then
      Me.txt_Externe_Fichier.Focus()
      Me.txt_Externe_Fichier.Select()
      MsgBox(g_Local.GetText(IdRes, "_#1966", "Veuillez choisir un fichier source."), MsgBoxStyle.Critical, Me.Text)
      Return False
    Else
      If My.Computer.FileSystem.FileExists(h_text) = False Then
        Me.txt_Externe_Fichier.Focus()
        Me.txt_Externe_Fichier.Select()
        MsgBox(g_Local.GetText(IdRes, "_#1133", "Ce fichier n'existe pas.  Veuillez choisir un chemin valide."), MsgBoxStyle.Critical, Me.Text)
        Return False
      End If
    End If
    Return True
  End Function

  ''' <summary>
  ''' Opens the source folder in Explorer only after checking that a folder is known and that it
  ''' exists. The launch waits on the started process with no timeout, and any error from it is
  ''' ignored.
  ''' </summary>
  Private Sub Source_Ouvrir_Dossiers_Sources()
    Dim h_text As String = Source_Get_Dossier_Source()
    If String.IsNullOrWhiteSpace(h_text) Then
      MsgBox(g_Local.GetText(IdRes, "_#1966", "Veuillez choisir un fichier source."), MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If

    If My.Computer.FileSystem.DirectoryExists(h_text) = False Then
      MessageBox.Show(g_Local.GetText(IdRes, "_#1061", "Ce répertoire n'existe pas ou n'est pas accessible."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Exit Sub
    End If

    Try
      Shell("Explorer.exe  """ & h_text & """", AppWinStyle.NormalFocus, True, -1)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' The path is read again and rechecked just before the process starts it.
  ''' </summary>
  Private Sub Source_Ouvrir_Fichier_Source()
    If Source_Controler_Existance_Fichier_Source() Then
      Dim h_Process As New Process()
      h_Process.StartInfo.FileName = Source_Get_Fichier_Source()

      If Not String.IsNullOrEmpty(h_Process.StartInfo.FileName) AndAlso My.Computer.FileSystem.FileExists(h_Process.StartInfo.FileName) Then
        h_Process.StartInfo.Arguments = ""
        h_Process.StartInfo.CreateNoWindow = True
        h_Process.Start()
      End If
      h_Process.Dispose()

    End If
  End Sub

  ''' <summary>
  ''' Shared path for "Vérifier" (False) and "Importer" (True). Both read the XLSX file into a store
  ''' and show the report. Import then chains three steps, each run only if the previous one
  ''' succeeded: pushing computed measures into the datamart, serialising the store, and saving the
  ''' document's serial data.
  ''' </summary>
  Private Sub Source_Verifier_et_Importer(ByVal p_Importer As Boolean)
    Dim h_External As claAppCubeExternal

    ' Only a user allowed to save the model may verify or import; the check runs before anything
    ' is opened.
    If _frmCube.WinCube.Peut_sauvegarder_modele_cube = False Then
      Dim h_title As String = g_Local.GetText(IdRes, "_#1948", "Import d'un fichier source") 'Import d'un fichier source
      MsgBox(g_Local.GetText(IdRes, "_#2105", "Seul le propriétaire du modèle peut importer un fichier de mesures externes"), MsgBoxStyle.Critical, h_title)

      Exit Sub
    End If

    If Source_Controler_Existance_Fichier_Source() Then

      ' Import works on the cube's own External object so its results persist; verification uses a
      ' fresh object so the cube's store is left untouched.
      If p_Importer Then
        h_External = _AppCube.External
      Else
        h_External = New claAppCubeExternal(_oBag, _oBag.UserInfo.Id_Env, _AppCube)
      End If

      ' An open failure stops here, before the progress window exists, so nothing needs closing.
      If h_External.Ouvrir_Magasin(_oDoc, p_Importer) = False Then
        MsgBox(h_External.ErrorMsg, MsgBoxStyle.Critical, Me.Text)
        Exit Sub
      End If

      'Création de la fenêtre de progression
      _frmProg = New frmProgression
      _frmProg.Titre = g_Local.GetText(IdRes, "_#1948", "Import d'un fichier source") 'Import d'un fichier source
      _frmProg.ConfigurerMinimum()
      _frmProg.Show()

      ' Progress is set to fixed stages: 10 after opening, then 30, 80 and 90 as the import steps
      ' start. DoEvents lets the window repaint between these blocking calls.
      _frmProg.ModifierProgression1(10, "") 'Import d'un fichier source'

      'Traite le fichier excel'
      System.Windows.Forms.Application.DoEvents()
      ' For verification, bOK and the report from this call are the final result.
      Dim source As String = Source_Get_Fichier_Source()
      Dim bOK As Boolean = h_External.Importer_Fichier_Source(source, "xlsx")
      Dim sCR As String = h_External.CompteRendu
      ' On import failure a note that the external data file was not saved is appended; each later
      ' failure appends its own error text to the same report.
      If p_Importer Then
        If bOK = False Then
          sCR = sCR + vbLf + vbLf + g_Local.GetText(IdRes, "_#1967", "Le fichier des données externes n'a pas été enregistré.")
        End If

        If bOK Then
          'Ajout des données calculées dans le fichier de données externes
          _frmProg.ModifierProgression1(30, "")  'Import d'un fichier source'
          _frmProg.BringToFront()
          System.Windows.Forms.Application.DoEvents()
          bOK = _AppCube.Push_Measures_in_Datamart()
          If bOK = False Then
            sCR += vbLf + _AppCube.External.ErrorMsg
            sCR += vbLf + g_Local.GetText(IdRes, "_#1968", "L'ajout des données complémentaires dans le fichier des données externes a échoué.")
          End If
        End If

        If bOK Then
          'Enregistrement du fichier de données externes
          _frmProg.ModifierProgression1(80, "") 'Import d'un fichier source'
          _frmProg.BringToFront()
          System.Windows.Forms.Application.DoEvents()
          bOK = h_External.Serialiser_Magasin()
          If bOK = False Then
            sCR += vbLf + h_External.ErrorMsg
            sCR += vbLf + g_Local.GetText(IdRes, "_#1969", "L'enregistrement du fichier des données externes a échoué.")
          End If
        End If

        ' The permission is checked again just before the document's serial data is written; if it
        ' no longer holds, this step is skipped and bOK stays True.
        If bOK Then
          If _frmCube.WinCube.Peut_sauvegarder_modele_cube Then

            'Enregistrement du document
            _frmProg.ModifierProgression1(90, "")  'Import d'un fichier source'
            _frmProg.BringToFront()
            System.Windows.Forms.Application.DoEvents()
            bOK = _frmCube.WinCube.AppXmldoc.Update_Serial_Data(_frmCube.WinCube.Doc.Id_Doc, _frmCube.WinCube.Doc.Serial_Data, _
                                                                _frmCube.WinCube.Doc.Version_data, _frmCube.WinCube.Doc.Date_maj_data)

            If bOK = False Then
              sCR += vbLf + _frmCube.WinCube.AppXmldoc.ErrorMsg
              sCR += vbLf + g_Local.GetText(IdRes, "_#1969", "L'enregistrement du fichier des données externes a échoué.")
            End If
          End If
        End If

        ' On full success the accumulated report is replaced by one success message, and the
        ' status label is refreshed.
        If bOK Then
          sCR = g_Local.GetText(IdRes, "_#1951", "Le fichier des mesures externes a été importé avec succès.")
          Source_Agencer()
        End If
      End If

      ' The store and the progress window are closed on every path after opening, and
      ' Source_Agencer refreshes the journal buttons, since a run may have produced a new journal.
      h_External.Fermer_Magasin()
      _frmProg.Close()
      _frmProg.Dispose()
      Source_Agencer()

      If bOK Then
        MsgBox(sCR, MsgBoxStyle.Information, Me.Text)
      Else
        ' On failure the user can open the source file or the journal of the same run
        ' (verification or import), or just close.
        Select Case frmMsgBox.ShowMsg(sCR, "", g_Local.GetText(IdRes, "_#1964", "Ouvrir le fichier %1", "XLSX"), g_Local.GetText(IdRes, "_#1965", "Voir le journal"), g_Local.GetText(IdRes, "_#0367", "Fermer"), eMsgBoxIcon.Error, Me.Text)
          Case eMsgBoxResult.Choice1
            Source_Ouvrir_Fichier_Source()
          Case eMsgBoxResult.Choice2
            Source_Afficher_Journal(p_Importer)
        End Select
      End If
    End If
  End Sub

  ''' <summary>
  ''' A new, never-saved document has no journal; otherwise the journal exists only if the path is
  ''' non-empty and the file is on disk.
  ''' </summary>
  Private Function Source_Existe_Journal(ByVal p_Importer As Boolean) As Boolean
    If _oDoc.Est_Nouveau_Document Then Return False

    Dim h_Path As String = _AppCube.External.Get_Path_Journal(_oDoc, p_Importer)
    If String.IsNullOrEmpty(h_Path) OrElse My.Computer.FileSystem.FileExists(h_Path) = False Then
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Does nothing when the journal path is empty or the file is missing.
  ''' </summary>
  Private Sub Source_Afficher_Journal(ByVal p_Importer As Boolean)
    Dim h_Process As New Process()
    h_Process.StartInfo.FileName = _AppCube.External.Get_Path_Journal(_oDoc, p_Importer)

    If Not String.IsNullOrEmpty(h_Process.StartInfo.FileName) AndAlso My.Computer.FileSystem.FileExists(h_Process.StartInfo.FileName) Then
      h_Process.StartInfo.Arguments = ""
      h_Process.StartInfo.CreateNoWindow = True
      h_Process.Start()
    End If
    h_Process.Dispose()
  End Sub

  ''' <summary>
  ''' Refreshes the external-measures tab from the licence, the document state and the selected
  ''' radio; it runs after loading, after each path change and after each verify or import.
  ''' </summary>
  Private Sub Source_Agencer()
    If _oBag.UserLicence.Option_Mesures_Externes = False Then
      Me.btn_Externe_Verifier.Enabled = False
      Me.btn_Externe_Importer.Enabled = False
      Me.btn_Externe_Journal_Verif.Enabled = False
      Me.btn_Externe_Journal_Import.Enabled = False
      Me.btn_Externe_Ouvrir_Fichier_Source.Enabled = False
      Exit Sub
    End If

    ' The status label shows "not saved yet", "never imported" (empty serial data) or the date and
    ' time of the last import, in that order of priority.
    If _oDoc.Est_Nouveau_Document = True Then
      Me.lbl_Externe_Dernier_import.Text = g_Local.GetText(IdRes, "_#1970", "Le modèle n'a pas encore été enregistré.")
    Else
      If String.IsNullOrWhiteSpace(_oDoc.Serial_Data) Then 'datamart externe inexistant?
        Me.lbl_Externe_Dernier_import.Text = g_Local.GetText(IdRes, "_#1971", "Les mesures externes n'ont pas encore été importées.")
      Else
        Me.lbl_Externe_Dernier_import.Text = g_Local.GetText(IdRes, "_#1972", "Date de la dernière actualisation des mesures externes : le %1 à %2", _oDoc.Date_maj_data.ToShortDateString, _oDoc.Date_maj_data.ToShortTimeString)
      End If
    End If

    If Me.rad_Externe_Defaut.Checked Then
      Me.txt_Externe_Defaut.Enabled = True
      Me.txt_Externe_Fichier.Enabled = False
    Else
      Me.txt_Externe_Defaut.Enabled = False
      Me.txt_Externe_Fichier.Enabled = True
    End If

    ' Verifying and importing need a saved document, so both buttons stay off for a new one.
    If _oDoc.Est_Nouveau_Document Then
      Me.btn_Externe_Verifier.Enabled = False
      Me.btn_Externe_Importer.Enabled = False
    Else
      Me.btn_Externe_Verifier.Enabled = True
      Me.btn_Externe_Importer.Enabled = True
    End If

    Me.btn_Externe_Ouvrir_Fichier_Source.Enabled = True
    ' Each journal button is enabled only when its own journal file exists.
    Me.btn_Externe_Journal_Verif.Enabled = Source_Existe_Journal(False)
    Me.btn_Externe_Journal_Import.Enabled = Source_Existe_Journal(True)

  End Sub

#End Region

#Region " Déclaration des gestionnaires d'événements des contrôles "

  ''' <summary>
  ''' Runs a dry verification that leaves the cube's external store untouched.
  ''' </summary>
  Private Sub btn_Externe_Verifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Externe_Verifier.Click
    Source_Verifier_et_Importer(False)
  End Sub

  ''' <summary>
  ''' Runs a full import that updates the store and the document.
  ''' </summary>
  Private Sub btn_Externe_Importer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Externe_Importer.Click
    Source_Verifier_et_Importer(True)
  End Sub

  Private Sub btn_Externe_Ouvrir_Dossier_Sources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Externe_Ouvrir_Dossier_Sources.Click
    Source_Ouvrir_Dossiers_Sources()
  End Sub

  Private Sub btn_Externe_Ouvrir_Fichier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Externe_Ouvrir_Fichier_Source.Click
    Source_Ouvrir_Fichier_Source()
  End Sub

  Private Sub btn_Externe_Journal_Verif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Externe_Journal_Verif.Click
    Source_Afficher_Journal(False)
  End Sub

  Private Sub btn_Externe_Journal_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Externe_Journal_Import.Click
    Source_Afficher_Journal(True)
  End Sub

  ''' <summary>
  ''' Both closing buttons only set a flag and close; saving and the DialogResult are decided in
  ''' OnClosing.
  ''' </summary>
  Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
    _Btn_OK_clic = True
    Me.Close()
  End Sub

  Private Sub btn_Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Appliquer.Click
    _Btn_Appliquer_clic = True
    Me.Close()
  End Sub

  ''' <summary>
  ''' Shared by the five option checkboxes; ignored during loading so the layout is applied once, at
  ''' the end of Formulaire_Configurer.
  ''' </summary>
  Private Sub chk_xxx_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_LargeurColonnes.CheckedChanged, chk_FontSize.CheckedChanged, chk_LimiterLignes_0.CheckedChanged, chk_LimiterLignes_1.CheckedChanged, chk_LimiterLignes_2.CheckedChanged
    If _FormulaireCharge = True Then
      Formulaire_Agencer()
    End If
  End Sub


  ''' <summary>
  ''' Keeps the fiscal-year sentence in step with the month offset.
  ''' </summary>
  Private Sub upd_Exercice_Mois_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles upd_Exercice_Mois.ValueChanged
    Formulaire_Modif_Libelle_Exercice()
  End Sub

  ''' <summary>
  ''' Snaps the slider to multiples of 10 and copies the result to the text box. Math.Round rounds
  ''' halves to even, so 84 gives 80, 85 gives 80 and 95 gives 100.
  ''' </summary>
  Private Sub trk_LargeurColonnes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trk_LargeurColonnes.ValueChanged
    If _trk_LargeurColonnes_Drag = True Then Exit Sub
    _trk_LargeurColonnes_Drag = True
    ' Setting Value here raises ValueChanged again; the guard flag makes that nested call return
    ' at once.
    trk_LargeurColonnes.Value = Math.Round(trk_LargeurColonnes.Value / 10) * 10
    txt_LargeurColonnes.Text = trk_LargeurColonnes.Value
    _trk_LargeurColonnes_Drag = False
  End Sub

  ''' <summary>
  ''' Both radios share this handler, so switching modes re-enables the matching path box.
  ''' </summary>
  Private Sub rad_Externe_Defaut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Externe_Defaut.CheckedChanged, rad_Externe_Fichier.CheckedChanged
    Source_Agencer()
  End Sub

  ''' <summary>
  ''' Browses for an XLSX file anywhere. The dialog starts in the folder of the current path, or in
  ''' My Documents when the box is blank; an unparsable path leaves the start folder empty.
  ''' </summary>
  Private Sub txt_Externe_Fichier_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Externe_Fichier.RightButtonClick
    Dim h_FileName, h_InitialDirectory As String

    Try
      If String.IsNullOrWhiteSpace(txt_Externe_Fichier.BoxText) Then
        h_InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
      Else
        h_InitialDirectory = Path.GetDirectoryName(txt_Externe_Fichier.BoxText)
      End If
    Catch ex As Exception
      h_InitialDirectory = String.Empty
    End Try

    With OpenFileDialog1
      .InitialDirectory = h_InitialDirectory
      .Filter = "XLSX files (*.xlsx)|*.xlsx"
      .RestoreDirectory = True

      .FileName = txt_Externe_Fichier.BoxText

      If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        h_FileName = .FileName
        txt_Externe_Fichier.BoxText = h_FileName
        Source_Agencer()
      End If

    End With
  End Sub

  ''' <summary>
  ''' Clicking the default-folder box selects its radio, so what the user types there is what gets
  ''' saved.
  ''' </summary>
  Private Sub txt_Externe_Defaut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Externe_Defaut.Click
    rad_Externe_Defaut.Checked = True
  End Sub

  ''' <summary>
  ''' Picks a file name from the external-measures folder with the list dialog; only the name is
  ''' stored, and Source_Get_Fichier_Source rebuilds the full path from the folder.
  ''' </summary>
  Private Sub txt_Externe_Defaut_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Externe_Defaut.RightButtonClick
    Dim dlg As New frmDialogNomCubeListe
    Dim Filtres As String() = {"*.xlsx"}

    With dlg
      .Icon = Me.Icon
      .Titre = g_Local.GetText(IdRes, "_#1973", "Sélectionner un fichier source")
      .Formulaire_Configurer(False, False, txt_Externe_Defaut.BoxText, _AppCube.RepertoireMesuresExternes, Filtres)
      .ShowDialog()
      ' The result is read before Dispose so it can decide whether to take the chosen file.
      Dim h_Result As DialogResult = .DialogResult
      .Dispose()
      If h_Result = Windows.Forms.DialogResult.OK Then
        txt_Externe_Defaut.BoxText = dlg.Fichier
        Source_Agencer()
      End If
    End With
  End Sub

  ''' <summary>
  ''' Refreshes the tab once a typed path has been validated.
  ''' </summary>
  Private Sub txt_Externe_Fichier_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Externe_Fichier.Validated
    Source_Agencer()
  End Sub

#End Region


End Class
