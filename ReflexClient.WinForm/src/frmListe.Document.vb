' Loads a list document into this list form, either as a new empty document or by reading a stored
' one by id, and saves it back. Both load paths create an XML manager and a control binder, run
' Fichier_XML_Restaurer to push every stored section into the field table and the form controls,
' then call Formulaire_Agencer and release both objects. _ChargementListeEnCours is set at the
' start of a load and cleared before that final layout. Saving builds a fresh XML manager, fills
' it through Fichier_XML_Sauver, then inserts or updates the detail row depending on its row
' state.
Imports ReflexClient.Common
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports CalreVo.Cube.Actor

Partial Public Class frmListe
  Inherits Form

#Region "Initialisations du Document : Nouveau / Ouvrir"

  ''' <summary>
  ''' Creation mode must be accepted before anything is loaded; if it is refused, an internal error
  ''' is shown and False is returned. Otherwise it loads the empty document through the -1 id and
  ''' closes the form when that load fails.
  ''' </summary>
  Private Function Document_Nouveau() As Boolean

    If Not Switch_Definir_ModeSaisie_Creation() Then
      MsgBox("Internal Error : Le formulaire de liste ne peut pas être ouvert en mode création.", MsgBoxStyle.Critical, "")
      Return False
    End If

    If Not Formulaire_Charger_Document(-1) Then
      Me.Close()
    End If
    Return True
  End Function

  ''' <summary>
  ''' The id -1 is the sentinel for a new document; any other value is an xmldoc id, which switches
  ''' to modification mode and is read from the base. False is returned only when
  ''' Base_Ouvrir_Document fails, before the title or layout are touched.
  ''' </summary>
  Private Function Formulaire_Charger_Document(p_Id_xmldoc As Integer) As Boolean

    _ChargementListeEnCours = True

    If p_Id_xmldoc <> -1 Then Switch_Definir_ModeSaisie_Modification()

    If p_Id_xmldoc = -1 Then
      Base_Initialiser_Document_Vide()
    Else
      If Not Base_Ouvrir_Document(p_Id_xmldoc) Then
        Return False
      End If
    End If

    If p_Id_xmldoc = -1 Then
      ' For a new list the title reads "<list title> - Nouvelle liste - <base description>".
      Me.Text = _Titre_Liste & " - " & _oLocal.GetText(Asy.IdRes, "_#0689", "Nouvelle liste")
    Else
      Me.Text = _Titre_Liste & " - " & _Nom_Liste
    End If
    Me.Text = Me.Text & " - " & _oBaseCliente.Registry_Cli_Base_Description

    ' The tab, menu, option and permission layouts run only after the document values and the
    ' input mode are set, so they reflect what was loaded.
    Me.Switch_Agencer_Onglets()
    Me.Switch_Agencer_Menus_et_Boutons()
    Me.Switch_Agencer_Options()
    Me.Switch_Agencer_Permissions()
    Me.Formulaire_Afficher_Commentaires()

    Me.ActiveControl = ts_Actions
    txt_Select0.Focus()

    Return True
  End Function

  ''' <summary>
  ''' Builds a new detail row through New_Detail_Document and sets _Id_doc to -1, the same sentinel
  ''' used by Formulaire_Charger_Document. An initialised but empty XML manager then goes through
  ''' the same restore path as a stored document, so controls fall back to the defaults passed by
  ''' the restore calls.
  ''' </summary>
  Public Sub Base_Initialiser_Document_Vide()

    ' Initialiser les variables globales.
    '------------------------------------
    _oAppXmldoc.New_Detail_Document(_ds_DetailDoc)
    row_DetailDoc = _ds_DetailDoc.crmd_xmldoc(0)
    _Id_doc = -1
    bar_Status_Id.Text = ""
    _Nom_Liste = _oLocal.GetText(Asy.IdRes, "_#0689", "Nouvelle liste")
    _Version_Fichier = row_DetailDoc.version


    ' Créer le document XML initial.
    '-------------------------------
    _oXmlManager = New claXmlIniManager
    _oXmlManager.Initialiser()

    _oControlXML = New claWinControlXML(_oXmlManager)
    Fichier_XML_Restaurer()

    ' The loading flag is cleared before Formulaire_Agencer, so the layout and grid fill that
    ' follow see the load as finished.
    _ChargementListeEnCours = False

    ' Formulaire_Charger_Document() --> Formulaire_Agencer() --> Grille_Remplir().
    Formulaire_Agencer()

    ' The XML helpers live only for the duration of the restore; saving creates its own pair.
    _oControlXML = Nothing
    _oXmlManager = Nothing

  End Sub

  ''' <summary>
  ''' Four failures show a message and return False: the fill fails, no row comes back, the stored
  ''' version is older than _ctVersionFichier, or deserialisation throws. On success it follows the
  ''' same restore and layout path as an empty document.
  ''' </summary>
  Public Function Base_Ouvrir_Document(p_Id_xmldoc As Integer) As Boolean

    ' Initialiser les variables globales.
    '------------------------------------
    bar_Status_Id.Text = ""

    ' Lire le document.
    '------------------
    If Not _oAppXmldoc.Fill_Detail_Document(_ds_DetailDoc, p_Id_xmldoc) Then
      MsgBox(_oLocal.GetText(Asy.IdRes, "_#2128", "Echec à l'ouverture du modèle : ") & vbCrLf & p_Id_xmldoc & vbCrLf & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical)
      Return False
    End If

    ' A successful fill can still return no row for an unknown id, so the row count is checked
    ' before indexing row 0.
    If _ds_DetailDoc.crmd_xmldoc.Rows.Count = 0 Then
      MsgBox("Internal Error : Record Not Found" & vbCrLf & p_Id_xmldoc, MsgBoxStyle.Critical)
      Return False
    End If

    ' Initialiser les variables globales.
    '------------------------------------
    row_DetailDoc = _ds_DetailDoc.crmd_xmldoc(0)
    _Id_doc = row_DetailDoc.id_xmldoc
    bar_Status_Id.Text = _oLocal.GetText(Asy.IdRes, "_#0740", "Liste") & " #" & _Id_doc
    _Nom_Liste = row_DetailDoc.lib_xmldoc

    _Version_Fichier = row_DetailDoc.version
    ' Only strictly older versions are rejected. For example, with _ctVersionFichier at 3, a
    ' stored version of 2 is refused and "2" fills %1 in the message, while 3 or higher is
    ' accepted.
    If _Version_Fichier < _ctVersionFichier Then
      MsgBox(_oLocal.GetText(Asy.IdRes, "_#2128", "Echec à l'ouverture du modèle : ") & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#2129", "La version du modèle (%1) est trop ancienne.", CStr(_Version_Fichier)), MsgBoxStyle.Critical, "")
      _ChargementListeEnCours = False
      Return False

    End If

    ' Charger le document XML.
    '-------------------------
    _oXmlManager = New claXmlIniManager
    ' A serial that cannot be deserialised is reported with the exception text, and the loading
    ' flag is reset before returning False.
    Try
      _oXmlManager.Deserialiser(row_DetailDoc.serial)
    Catch Ex As Exception
      MsgBox(_oLocal.GetText(Asy.IdRes, "_#2128", "Echec à l'ouverture du modèle : ") & vbCrLf & Ex.Message, MsgBoxStyle.Critical)
      _ChargementListeEnCours = False
      Return False
    End Try

    _oControlXML = New claWinControlXML(_oXmlManager)
    Fichier_XML_Restaurer()
    _ChargementListeEnCours = False

    ' Formulaire_Charger_Document() --> Formulaire_Agencer() --> Grille_Remplir().
    Formulaire_Agencer()

    _oControlXML = Nothing
    _oXmlManager = Nothing

    Return True
  End Function
#End Region

#Region "Restaurer"
  ''' <summary>
  ''' Needs _oControlXML to be set. Each assignment to Section selects the section that the
  ''' following reads and restores use. Sections are read in this order: columns, criteria, then the
  ''' forced context filters, selection, filters, options and mailing.
  ''' </summary>
  Private Sub Fichier_XML_Restaurer()

    Dim loc_Message As String
    Dim loc_NumOrdre As Integer
    Dim loc_CptOrder As Integer
    Dim loc_Value As String
    Dim loc_ValueIdentified As String
    Dim loc_Width As Integer

    Dim loc_tab_SortFieldName(2) As String

    _oControlXML.Section = _ctSection_Document


    ' Onglets de sélection.
    '----------------------
    _oControlXML.Section = _ctSection_ListeChamps
    ' Keys Col_0, Col_1 and so on are read until the first missing one, which returns "?".
    ' loc_NumOrdre follows the XML keys, while loc_CptOrder counts only fields that were found, so
    ' Order stays contiguous. Example: Col_0=A (known), Col_1=B (unknown), Col_2=C (known), Col_3
    ' absent gives A order 0 and C order 1, with widths read from Width_0 and Width_2. If no field
    ' is found, Switch_Init_Table_Champs sets the default columns.
    loc_NumOrdre = 0
    loc_CptOrder = 0
    Do
      loc_Value = "Col_" & loc_NumOrdre
      ' Lit un code interne.
      '---------------------
      loc_ValueIdentified = _oControlXML.Lire_Valeur(loc_Value, "?")
      If loc_ValueIdentified <> "?" Then
        If _dt_ChampRef.Rows.Contains(loc_ValueIdentified) Then

          With _dt_ChampRef.FindByFieldName(loc_ValueIdentified)
            ' Champ trouvé.
            '--------------
            .Checked = True
            .Order = CShort(loc_CptOrder)
            loc_CptOrder = loc_CptOrder + 1
            ' Lire width.
            loc_Value = "Width_" & loc_NumOrdre
            ' A missing width gives 75; Val turns a non-numeric value into 0.
            loc_Width = CInt(Val(_oControlXML.Lire_Valeur(loc_Value, "75")))
            .Width = CShort(loc_Width)
          End With

        Else
          ' Champ non trouvé : apparition d'une boite de dialogue.
          '-------------------------------------------------------
          loc_Message = _oLocal.GetText(Asy.IdRes, "_#0942", "Ouverture d'une liste")
          ' An unknown field only drops its column, with a warning naming the field; the restore
          ' continues.
          MsgBox(_oLocal.GetText(Asy.IdRes, "_#0943", "La donnée '%1'%/n'est pas définie sur votre poste, la colonne a été ignorée.", Switch_Get_Libelle_Champ(loc_ValueIdentified)), MsgBoxStyle.Exclamation, loc_Message)
        End If

      End If

      loc_NumOrdre += 1
    Loop Until loc_ValueIdentified = "?"

    ' Si aucun champ n'a été restauré, alors ajouter les séquences par défaut de la liste.
    If loc_CptOrder = 0 Then Me.Switch_Init_Table_Champs()

    _oControlXML.Section = _ctSection_Criteres
    ' Only selection slots that have a field name are read, each keyed by that field name. Values
    ' are stored with "=" escaped as "&equal;" and are unescaped here.
    For loc_NumOrdre = 0 To _tab_txt_Select.GetUpperBound(0)
      If Not (String.IsNullOrEmpty(_tab_FieldName_Select(loc_NumOrdre))) Then
        loc_Value = _oControlXML.Lire_Valeur(_tab_FieldName_Select(loc_NumOrdre), "")
        loc_Value = loc_Value.Replace("&equal;", "=")
        _tab_txt_Select(loc_NumOrdre).BoxText = loc_Value
      End If
    Next
    ' The context filters run after the restored criteria, so the forced context values are set
    ' last. An id of -1 or a blank code means there is no context.
    If _Contexte_IdSociete > -1 Then Me.Selection_Forcer_Filtrage_Contexte("id_societe", _Contexte_IdSociete.ToString)
    If Not String.IsNullOrWhiteSpace(_Contexte_CodeSociete) Then Me.Selection_Forcer_Filtrage_Contexte("cod_societe", _Contexte_CodeSociete)
    If _Contexte_IdContact > -1 Then Me.Selection_Forcer_Filtrage_Contexte("id_contact", _Contexte_IdContact.ToString)
    Me.Selection_Agencer_Btn_Raz()

    _oControlXML.Section = _ctSection_Selection

    ' Each group of controls is restored only when the context or cube type uses it; the second
    ' argument is the default passed for that control.
    If _Contexte_AxeTemporel Then
      _oControlXML.Restaurer(cbo_AxeTemporel, "")
      _oControlXML.Restaurer(rad_AxeTemporel_Tout, False)
      _oControlXML.Restaurer(rad_AxeTemporel_cbo, False)
      _oControlXML.Restaurer(rad_AxeTemporel_Plage, False)
      _oControlXML.Restaurer_Combobox_Index(cbo_AxeTemporel_Periode, 0)
      _oControlXML.Restaurer(upd_AxeTemporel_NbPeriodes)
      _oControlXML.Restaurer(chk_AxeTemporel_PeriodeEnCours, False)
      _oControlXML.Restaurer(dat_AxeTemporel_du)
      _oControlXML.Restaurer(dat_AxeTemporel_au)
      ' The picker layout runs only after all temporal controls have been restored.
      Me.Selection_Agencer_Picker_AxeTemporel()
    End If

    If _Contexte_TypeRelation Then
      _oControlXML.Restaurer(chk_Suspects, True)
      _oControlXML.Restaurer(chk_Prospects, True)
      _oControlXML.Restaurer(chk_Clients, True)
      _oControlXML.Restaurer(chk_Fournisseurs, True)
      _oControlXML.Restaurer(chk_Partenaires, True)
      _oControlXML.Restaurer(chk_Concurrents, True)
      _oControlXML.Restaurer(chk_Sans_Societe, False)
    End If

    If _Contexte_TypeCube = eTypeCube.Opportunites Then
      _oControlXML.Restaurer(chk_FiltreOpport_Bas, True)
      _oControlXML.Restaurer(chk_FiltreOpport_Normal, True)
      _oControlXML.Restaurer(chk_FiltreOpport_Haut, True)
      _oControlXML.Restaurer(chk_FiltreOpport_Cloture, False)
      _oControlXML.Restaurer(dat_Opport_Creation_Du)
      _oControlXML.Restaurer(dat_Opport_Creation_Au)
      _oControlXML.Restaurer(dat_Opport_Signature_Du)
      _oControlXML.Restaurer(dat_Opport_Signature_Au)
      _oControlXML.Restaurer(cbo_Opport_Etape, "")
      _oControlXML.Restaurer(trk_Opport_Probabilite)
      ' The handler is called directly, with new sender and argument objects, so that whatever it
      ' derives from the trackbar matches the restored value.
      trk_Opport_Probabilite_ValueChanged(New Object, New System.EventArgs)
    End If

    If _Contexte_TypeCube = eTypeCube.Devis Then
      _oControlXML.Restaurer(chk_FiltreDevis_Representatif, False)
      _oControlXML.Restaurer(chk_FiltreDevis_Accepte, False)
      _oControlXML.Restaurer(chk_FiltreDevis_Renouvellement, False)
    End If

    If _Contexte_TypeCube = eTypeCube.Commandes Then
      _oControlXML.Restaurer(chk_Cde_commerciale, True)
      _oControlXML.Restaurer(chk_Cde_production, False)
      _oControlXML.Restaurer(chk_Cde_Autre, False)
    End If

    ' Dossiers reuses the three order checkboxes of Commandes and adds the history and closed
    ' flags.
    If _Contexte_TypeCube = eTypeCube.Dossiers Then
      _oControlXML.Restaurer(chk_Cde_commerciale, True)
      _oControlXML.Restaurer(chk_Cde_production, False)
      _oControlXML.Restaurer(chk_Cde_Autre, False)
      _oControlXML.Restaurer(chk_Cde_dossier_histo, True)
      _oControlXML.Restaurer(chk_Cde_dossier_clos, False)
    End If

    If _Contexte_TypeCube = eTypeCube.QLF_Achat Then
      Dim loc_Value_Int As Integer
      ' Granularity is stored as an integer. An unparseable value becomes 0, and any value
      ' matching neither Commande nor Reception selects Tout.
      If Not Integer.TryParse(_oControlXML.Lire_Valeur(_ctKeyGranularite, "0"), loc_Value_Int) Then loc_Value_Int = 0
      Select Case loc_Value_Int
        Case eGranulariteAchat.Commande
          rad_Achat_Commande.Checked = True
        Case eGranulariteAchat.Reception
          rad_Achat_Reception.Checked = True
        Case Else
          rad_Achat_Tout.Checked = True
      End Select
    End If

    If _Contexte_TypeCube = eTypeCube.Affaires Then
      _oControlXML.Restaurer(chk_Aff_Definitif, True)
    End If

    _oControlXML.Restaurer(chk_InclureAnnule, False)
    ' A missing key gives "1", so the SQL complement is enabled by default.
    _Activer_ComplementSQL = CBool(_oControlXML.Lire_Valeur(_ctKeyActiverComplementSQL, "1"))
    _Filtre_ComplementSQL = _oControlXML.Lire_Valeur(_ctKeyFiltreComplementSQL, "")
    ' Line breaks in the complement filter are stored as "&crlf" and restored here.
    _Filtre_ComplementSQL = _Filtre_ComplementSQL.Replace("&crlf", vbCrLf)

    ' Onglets des filtres.
    '---------------------
    Fichier_XML_Restaurer_Filtres()

    ' Onglets des options.
    '---------------------
    _oControlXML.Section = _ctSection_Options

    ' Supplies one default field per sort combo; the three entries match the three sort combos
    ' filled below.
    loc_tab_SortFieldName = Switch_Get_SortFieldName()

    Fichier_XML_Restaurer_cbo_Champ(_tab_cbo_Sort(0), loc_tab_SortFieldName(0))
    Fichier_XML_Restaurer_cbo_Champ(_tab_cbo_Sort(1), loc_tab_SortFieldName(1))
    Fichier_XML_Restaurer_cbo_Champ(_tab_cbo_Sort(2), loc_tab_SortFieldName(2))

    ' Ascending is checked whenever descending was not restored as checked, so each sort row gets
    ' a direction before Options_Agencer_Sort runs.
    For loc_NumOrdre = 0 To _tab_cbo_Sort.GetUpperBound(0)
      _oControlXML.Restaurer(_tab_rad_SortDesc(loc_NumOrdre), False)
      If _tab_rad_SortDesc(loc_NumOrdre).Checked = False Then _tab_rad_SortAsc(loc_NumOrdre).Checked = True
      Me.Options_Agencer_Sort(loc_NumOrdre)
    Next

    _oControlXML.Section = _ctSection_Options
    ' The page-break combo goes through the same field check and fallback as the sort combos.
    Fichier_XML_Restaurer_cbo_Champ(cbo_PageBreak, Switch_Get_BreakFieldName())
    _oControlXML.Restaurer(chk_PageBreak, False)
    _oControlXML.Restaurer(chk_BreakSumPrinted, False)
    _oControlXML.Restaurer(chk_ReportSumPrinted, False)
    Me.Options_Agencer_Impression()

    ' Onglets de publipostage.
    '------------------------
    _oControlXML.Section = _ctSection_Publipostage
    _oControlXML.Restaurer(chk_ActiverPublipostage, False)
    _oControlXML.Restaurer(txt_ModelePublipostage, "")
    _oControlXML.Restaurer(chk_ActuAutoPublipostage, False)

  End Sub

  ''' <summary>
  ''' Slots 0 through _ctMaxFiltre (inclusive) have their tag, label and text cleared first. Each
  ''' key is then dispatched: a non-numeric key is a field name whose unescaped value goes to
  ''' Filtres_Remplir_Slot, and a numeric key such as "3" is a slot number whose triplet supplies
  ''' the first two values for Filtres_Remplir_TextBox.
  ''' </summary>
  Private Sub Fichier_XML_Restaurer_Filtres()

    Dim loc_col_CleXml As ArrayList
    Dim loc_tab_FieldName() As String
    Dim loc_NumCol As Integer

    ' Purger les titres de Boites.
    '-----------------------------
    For loc_NumCol = 0 To _ctMaxFiltre
      _tab_txt_Filtre(loc_NumCol).Tag = ""
      _tab_txt_Filtre(loc_NumCol).LabelText = ""
      _tab_txt_Filtre(loc_NumCol).BoxText = ""
    Next

    ' Lire les critères.
    '-------------------
    _oControlXML.Section = _ctSection_Filtres
    loc_col_CleXml = _oControlXML.Lire_Cles
    For Each Cle As String In loc_col_CleXml
      If Not IsNumeric(Cle) Then
        Filtres_Remplir_Slot(Cle, _oControlXML.Lire_Valeur(Cle, "").Replace("&equal;", "="))
      Else
        loc_NumCol = CInt(Val(Cle))
        loc_tab_FieldName = _oControlXML.Lire_Triplet(Cle)
        Filtres_Remplir_TextBox(loc_NumCol, loc_tab_FieldName(0), loc_tab_FieldName(1))
      End If
    Next
  End Sub

  ''' <summary>
  ''' An empty stored value takes p_Defaut. "0" is kept without checking the field table. An unknown
  ''' field is warned about and replaced by p_Defaut. If the assignment throws or leaves nothing
  ''' selected, the first item is selected.
  ''' </summary>
  Private Sub Fichier_XML_Restaurer_cbo_Champ(p_cbo As VSComboBox, p_Defaut As String)

    Dim loc_FieldName As String
    Dim loc_Libelle As String

    loc_FieldName = _oControlXML.Lire_Valeur(p_cbo.Name, "")
    If loc_FieldName.Length = 0 Then
      loc_FieldName = p_Defaut
    Else
      If loc_FieldName <> "0" Then
        If Not _dt_ChampRef.Rows.Contains(loc_FieldName) Then
          loc_Libelle = _oLocal.GetText(Asy.IdRes, "_#0942", "Ouverture d'une liste")
          MsgBox(_oLocal.GetText(Asy.IdRes, "_#1523", "La donnée '%1'%/n'est pas définie sur votre poste.%/Un critère de tri sur cette donnée a été ignoré.", Switch_Get_Libelle_Champ(loc_FieldName)), MsgBoxStyle.Exclamation, loc_Libelle)
          loc_FieldName = p_Defaut
        End If
      End If
    End If

    Try
      p_cbo.SelectedValue = loc_FieldName
    Catch
      p_cbo.SelectedIndex = 0
    End Try

    If p_cbo.SelectedValue Is Nothing Then p_cbo.SelectedIndex = 0

  End Sub
#End Region

#Region "Base : Sauvegarder"

  ''' <summary>
  ''' DoEvents lets the status text and wait cursor show before the work starts. A fresh XML manager
  ''' is filled by Fichier_XML_Sauver and serialised into the row, together with the name, the
  ''' current version and a visibility of 1.
  ''' </summary>
  Private Sub Base_Sauvegarder_Document()

    Dim loc_SauvResult As Boolean = False
    Dim loc_ListeModifiee As Boolean = False

    bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0694", "Sauvegarde en cours") & "..."
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    Application.DoEvents()

    _oXmlManager = New claXmlIniManager()
    _oControlXML = New claWinControlXML(_oXmlManager)

    Fichier_XML_Sauver()

    ' Préparer l'enregistrement à sauver.
    '------------------------------------
    row_DetailDoc.lib_xmldoc = _Nom_Liste
    ' Stamping the current version means a saved document passes the version check in
    ' Base_Ouvrir_Document when it is reopened.
    row_DetailDoc.version = _ctVersionFichier
    row_DetailDoc.serial = _oXmlManager.Serialiser
    row_DetailDoc.visibilite = 1


    ' A row still in the Added state is inserted; any other row is updated.
    If row_DetailDoc.RowState = DataRowState.Added Then
      ' Création du document.
      '----------------------
      If _oAppXmldoc.Add_Detail_Document(_ds_DetailDoc) Then
        ' AcceptChanges leaves the row no longer Added, so the next save takes the update branch;
        ' the id is read after the insert.
        _ds_DetailDoc.AcceptChanges()
        _Id_doc = row_DetailDoc.id_xmldoc
        bar_Status_Id.Text = _oLocal.GetText(Asy.IdRes, "_#0740", "Liste") & " #" & _Id_doc

        ' Le document est désormais en mode Modification.
        Switch_Definir_ModeSaisie_Modification()

        ' Only a first insert sets this flag, so the WPF list refresh runs only for newly created
        ' documents.
        loc_ListeModifiee = True
        loc_SauvResult = True

      Else
        Dim loc_Titre As String = _oLocal.GetText(Asy.IdRes, "_#2103", "Création d'une liste")
        MsgBox(_oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical)
      End If

    Else
      ' Modification du document.
      '--------------------------
      If _oAppXmldoc.Update_Detail_Document(_ds_DetailDoc) Then
        _ds_DetailDoc.AcceptChanges()
        loc_SauvResult = True

      Else
        Dim loc_Titre As String = _oLocal.GetText(Asy.IdRes, "_#2104", "Modification d'une liste")
        MsgBox(_oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical)

      End If
    End If

    _oControlXML = Nothing
    _oXmlManager = Nothing

    ' Mise à jour du titre du formulaire.
    If loc_SauvResult Then
      Me.Text = _Titre_Liste & " - " & _Nom_Liste
      bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0831", "Sauvegarde du modèle réalisée avec succès.")
      ' The title and status message change, and the document list is reloaded, only when the add
      ' or update succeeded.
      Raise_Recharger_Liste_Documents()
    End If

    If loc_ListeModifiee Then
      ' Actualiser la liste WPF [Mes dossiers]
      f_Rafraichir_Liste_WPF(row_DetailDoc.id_xmldoc)
    End If

    System.Windows.Forms.Cursor.Current = Cursors.Default

    ' The layout is reapplied whether or not the save succeeded, for example to reflect
    ' modification mode after a creation.
    Formulaire_Agencer()

  End Sub

  ''' <summary>
  ''' Sends a selection message for the crmd_xmldoc table and the current cube type, carrying the
  ''' single saved id, through the default Messenger in the UcPresenter context.
  ''' </summary>
  Private Sub f_Rafraichir_Liste_WPF(p_Id_Cle As Integer)

    Dim loc_MessengerSelection As New claMessengerSelection

    loc_MessengerSelection.Id_Table = eSchemaTable.crmd_xmldoc
    loc_MessengerSelection.TypeCube = (_App_Cube.TypeCube)

    loc_MessengerSelection.ItemList.Add(p_Id_Cle, "", False)

    CalreVo.Wpf.Messenger.Default.Send(loc_MessengerSelection, ReflexClient.Common.eMessengerContext.UcPresenter)

  End Sub

#End Region

End Class
