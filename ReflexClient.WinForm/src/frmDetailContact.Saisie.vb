Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexClient.Common.CommonTools
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Wpf

Partial Public Class frmDetailContact
  Inherits System.Windows.Forms.Form

#Region "Gestion historique des fiches"

  '-----------------------------
  Private Function Contact_Saisie_Initialiser() As Boolean
    '-----------------------------

    Cursor.Current = Cursors.WaitCursor
    ' Builds an empty contact in creation mode. When _FormulaireSocieteForcee is set, the new row
    ' is attached to _Id_Societe_Forcee and _Id_Etablis_Force and both labels are looked up.
    ' Always returns True.
    SuspendLayout()

    '----- Initialiser le formulaire

    _FormulaireCharge = False

    '----- Initialiser les données

    _App_Contact.New_Detail_Contact(ds_DetailContact, _WinMeta.ds_MetaData)
    ' Rows(0) assumes New_Detail_Contact added one row. An empty table would throw here.
    row_DetailContact = ds_DetailContact.crmd_contact.Rows(0)
    If _FormulaireSocieteForcee Then
      row_DetailContact.id_societe = _Id_Societe_Forcee
      row_DetailContact.id_etablissement = _Id_Etablis_Force
      _ElementSociete = _App_Societe.Get_Element_Societe(row_DetailContact.id_societe)
      txt_Lib_Societe.BoxText = _ElementSociete.Libelle
      txt_Lib_Etablis.BoxText = _App_Etablis.Get_Lib_Etablis(row_DetailContact.id_etablissement)
    Else
      txt_Lib_Societe.BoxText = ""
      txt_Lib_Etablis.BoxText = ""
    End If
    Champs_Parametrer_Telephone()

    Opport_Init_Liste()
    Rdv_Init_Liste()
    _WinMemo.Init_Liste()

    Formulaire_Filtrer_Listes()
    '----- Préparer le formulaire en mode saisie
    _ModeSaisie = eModeSaisie.Creation
    _FormulaireCharge = True
    BindingContext(ds_DetailContact.crmd_contact).Position = 0
    _WinMeta.Charger_Donnees()
    Champs_Verrouiller_Picker()
    ChangementAffichage_Creation()
    Formulaire_Agencer()
    Navigation_Agencer()
    '---- Afficher le formulaire
    Text = _oLocal.GetText(Asy.IdRes, "_#0040", "Nouveau Contact")
    ActiveControl = txt_Nom
    txt_Nom.Focus()

    ResumeLayout()
    Cursor.Current = Cursors.Default

    Return True
  End Function ' Contact_Saisie_Initialiser

  '-------------------------------------------
  Private Function Contact_Saisie_Charger(ByVal p_Depuis_LivreBord As Boolean) As Boolean
    '-------------------------------------------

    Cursor.Current = Cursors.WaitCursor
    ' Loads the contact at the current navigation key. If no row comes back, it shows an error
    ' box, hides the form and returns False. ResumeLayout and the cursor are restored on that path
    ' too, because SuspendLayout has already run.
    SuspendLayout()


    '----- Lire le contact

    '----- Initialiser le formulaire
    _FormulaireCharge = False

    _App_Contact.Fill_Detail_Contact(ds_DetailContact, _WinMeta.ds_MetaData, _oNavigation.GetCurrentKey(p_Depuis_LivreBord))
    If ds_DetailContact.crmd_contact.Rows.Count = 0 Then
      _WinBox.AffMsg_Erreur("Internal Error : 'Contact' Not Found", "")
      If Visible Then Hide()
      ResumeLayout()
      Cursor.Current = Cursors.Default
      Return False
    End If

    row_DetailContact = ds_DetailContact.crmd_contact.Rows(0)

    'charger la societe en cours
    _ElementSociete = _App_Societe.Get_Element_Societe(row_DetailContact.id_societe)
    txt_Lib_Societe.BoxText = _ElementSociete.Libelle
    txt_Lib_Etablis.BoxText = _App_Etablis.Get_Lib_Etablis(row_DetailContact.id_etablissement)

    Champs_Parametrer_Telephone()

    Opport_Charger_Liste()
    Rdv_Charger_Liste()
    _WinMemo.Charger_Liste(row_DetailContact.id_contact)

    Formulaire_Filtrer_Listes()


    '----- Préparer le formulaire en mode consultation
    _ModeSaisie = IIf(_oBag.UserInfo.Modification_CRM_Autorisee, eModeSaisie.Modification, eModeSaisie.Consultation)
    _FormulaireCharge = True
    ' Marks the loaded rows as unchanged, so the later HasChanges test only sees edits made in the
    ' form.
    ds_DetailContact.AcceptChanges()

    '----- Afficher le premier enregistrement et charger les données meta
    BindingContext(ds_DetailContact.crmd_contact).Position = 0
    _WinMeta.Charger_Donnees()

    ' LivreBord_Write is skipped only when p_Depuis_LivreBord is True. Every other load writes it.
    If Not p_Depuis_LivreBord Then
      _oNavigation.LivreBord_Write()
    End If


    ' Each load updates the consultation date and sends a Record message for this contact.
    Recents_Basculer()

    Champs_Verrouiller_Picker()
    Navigation_Agencer()
    Formulaire_Agencer()
    Formulaire_Titrer()
    Champs_Formater_Telephone()

    '----- Afficher le formulaire
    If _EcranCourant = 2 Then
      ActiveControl = txt_Nom
      txt_Nom.Focus()
    End If

    ResumeLayout()
    Cursor.Current = Cursors.Default

        Return True
    End Function ' Contact_Saisie_Charger

    '-------------------------------------------------------------
    Private Sub Contact_Saisie_Basculer_Creation_Modif()
        '-------------------------------------------------------------

        '----- Préparer le formulaire en mode modification
        _ModeSaisie = eModeSaisie.Modification

        '----- Initialiser l'identifiant pour les mémos
        _WinMemo.Id_Cle = row_DetailContact.id_contact

        ' Called only after Contact_Data_Creer succeeds. The memo key above and the navigation
        ' entry below use the id_contact of the row just added.
        Formulaire_Filtrer_Listes()

        '----- Ajouter le contact dans la navigation
        _oNavigation.Index = _oNavigation.Add(row_DetailContact.id_contact)
        ' The new id is added and made current before the log is written.
        _oNavigation.LivreBord_Write()

        '----- Modification affichage
        Navigation_Agencer()
        ChangementAffichage_general()
        Formulaire_Agencer()

    End Sub ' Contact_Saisie_Basculer_Creation_Modif

    '----------------------------------
    Private Function Contact_Saisie_Valider() As Boolean
        '----------------------------------

        '----- Validation au niveau entête

        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(ong_General.Controls) Then
            Return False
        End If

        Return True

    End Function ' Contact_Saisie_Valider

    '-----------------------------------------------
    Private Sub Contact_Saisie_Enregistrer_Et_Nouveau()
        '-----------------------------------------------

        If Not Contact_Saisie_Enregistrer(False) Then Exit Sub

        ' The saved contact's company and site become the forced values for the next blank form. A
        ' contact with id_societe 0 leaves nothing forced.
        _FormulaireSocieteForcee = False
        _Id_Societe_Forcee = 0
        _Id_Etablis_Force = 0
        If row_DetailContact.id_societe > 0 Then
            _Id_Societe_Forcee = row_DetailContact.id_societe
            _Id_Etablis_Force = row_DetailContact.id_etablissement
            _FormulaireSocieteForcee = True
    End If

    Contact_Saisie_Initialiser()

  End Sub ' Contact_Saisie_Enregistrer_Et_Nouveau

    '-------------------------------------------------
    Private Function Contact_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        '-------------------------------------------------

        Dim v_Txt_Msg As String
        ' Returns True when nothing needs saving, when edits in Consultation are dropped, and when
        ' the user answers No to the confirmation (edits are then cancelled). Returns False only
        ' on failed validation or a failed save, so Contact_Saisie_Enregistrer_Et_Nouveau goes on
        ' to a blank form after a No. EndCurrentEdit runs before the name is read or changes are
        ' tested, so values still held in bound controls are counted.
        Dim v_Txt_Titre As String
        Dim v_Resultat_Action As Boolean

        '----- Si aucune saisie on ne fait rien

        If _ModeSaisie = eModeSaisie.ConsultationSeule Or _ModeSaisie = eModeSaisie.Aucun Then
            Return True
        End If

        ' Consultation means the user may not modify. Pending edits are cancelled rather than
        ' saved.
        If _ModeSaisie = eModeSaisie.Consultation Then
            Contact_Saisie_Abandonner()
            Return True
        End If


        '----- Valider avant d'enregistrer

        If Not Contact_Saisie_Valider() Then
            Return False
        End If

        '----- Presenter le contact en cours

        BindingContext(ds_DetailContact.crmd_contact).EndCurrentEdit()
        '----- Enregistrer la saisie en modification

        If _ModeSaisie = eModeSaisie.Creation Then
            '----- Enregistrer la saisie en création
            '----- Confirmation de validation
            If p_Confirmer Then
                v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0057", "Création d'un contact")
                v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0067", "Voulez-vous enregistrer le nouveau contact %1 %2 ?", row_DetailContact.nom, row_DetailContact.prenom)
                If _WinBox.AffMsg_Question_YesNo(v_Txt_Msg, v_Txt_Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Contact_Saisie_Abandonner()
                    Return True
                End If
            End If

            v_Resultat_Action = Contact_Data_Creer()
            If v_Resultat_Action Then
                ' The form switches to modification mode only on a successful create. A failed
                ' create stays in creation mode.
                Contact_Saisie_Basculer_Creation_Modif()
            End If

        Else
            '----- Enregistrer la modification dans le cache
            '----- Verifier avant si il y a des modifications
            If Not DatasetTools.HasChanges(ds_DetailContact) And Not _WinMeta.HasChanges() Then
                Return True
            End If
            '----- Confirmation de validation
            If p_Confirmer Then
                v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0042", "Voulez-vous enregistrer les modifications apportées au contact %1 %2 ?", row_DetailContact.nom, row_DetailContact.prenom)
                v_Txt_Titre = ""
                If _WinBox.AffMsg_Question_YesNo(v_Txt_Msg, v_Txt_Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Contact_Saisie_Abandonner()
                    Return True
                End If
            End If

            v_Resultat_Action = Contact_Data_Modifier()

        End If

        If v_Resultat_Action Then
            '------ Mettre à jour le titre pour intégrer le libellé
            Formulaire_Titrer()
        End If

        Return v_Resultat_Action

    End Function ' Contact_Saisie_Enregistrer


    '------------------------------------------------------------------
    Public Function Contact_Externe_Supprimer(ByVal p_Bag As claBag, ByVal Id_Contact As Integer, ByVal Nom_prenom_Contact As String) As Boolean
        '------------------------------------------------------------------

        Dim v_Txt_Msg As String
        ' Deletes a contact by id, whether or not it is the one shown. Returns False when the
        ' contact is not found, the right is refused, the user declines or the delete fails.
        ' _App_Contact is built from p_Bag if the form never created it.
        Dim v_Txt_Titre As String

        '----- Si le contact est dans le formulaire : on lance la suppression graphique
        Dim v_Contact_ouvert As Boolean = False
        If row_DetailContact IsNot Nothing Then
            ' The contact shown is deleted through Contact_Saisie_Supprimer, so the form and
            ' navigation follow. Any other contact goes straight to Contact_Data_Supprimer.
            v_Contact_ouvert = (Id_Contact = row_DetailContact.id_contact)  ' Detection d'un contact ouvert
        End If

        '----- Lire le contact pour verifier les droits
        Dim v_ds_Contact As New dsContact0
        Dim v_ds_MetaData As New dsMetaData0
        If ReferenceEquals(Nothing, _App_Contact) Then _App_Contact = New claAppContact(p_Bag)
        _App_Contact.Fill_Detail_Contact(v_ds_Contact, v_ds_MetaData, Id_Contact)
        Dim v_oRowDetailContact As dsContact0.crmd_contactRow

        '----- Si aucune ligne : on quitte
        If v_ds_Contact.crmd_contact.Rows.Count > 0 Then
            v_oRowDetailContact = v_ds_Contact.crmd_contact.Rows(0)
        Else
            Return False
        End If

        '----- Verifier les droits
        ' on ne verifie les droits que si il y a une societe

        If v_oRowDetailContact.id_societe > 0 Then
            ' The right depends on the company's relation type. A contact with id_societe 0 is
            ' deleted without this test.
            Dim v_Type_relation As eSchemaTypeRelation
            v_Type_relation = _App_Societe.Get_Type_Relation(v_oRowDetailContact.id_societe)
            If Not _oUser.Profil.TestRegistre_Suppression_Contact(v_Type_relation) Then
                Dim v_Txt_Resultat As String
                v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0045", "Suppression d'un contact")
                ' The message is the name line ending in " : ", followed by the refusal text on a
                ' new line.
                v_Txt_Resultat = _oLocal.GetText(Asy.IdRes, "_#2108", "Suppression impossible du contact %1 %2", v_oRowDetailContact.nom, v_oRowDetailContact.prenom) _
                       & " : "
                StringTools.ConcatNewLine(v_Txt_Resultat, _oLocal.GetText(Asy.IdRes, "_#0360", "Vous n'êtes pas autorisé à effectuer cette opération."))
                _WinBox.AffMsg_Erreur(v_Txt_Resultat, v_Txt_Titre)
                Return False

            End If
        End If
        '---------------------------------------------------------------------------------
        ' ici, on ne passe que si la suppression est autorisée
        '---------------------------------------------------------------------------------

        If v_Contact_ouvert Then
            '----- Supprimer un contact
            If Not Contact_Saisie_Supprimer() Then Return False

        Else ' si le contact n'est pas ouvert on le supprime directement
            v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0045", "Suppression d'un contact")
            v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0043", "%1 va être supprimé de la liste des contacts.", Nom_prenom_Contact) & vbNewLine &
                        _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
            If _WinBox.AffMsg_Question_YesNo(v_Txt_Msg, v_Txt_Titre, MessageBoxIcon.Exclamation) = DialogResult.No Then Return False

            '----- Supprimer le contact physiquement
            If Not Contact_Data_Supprimer(Id_Contact) Then Return False

            ' The deleted id is removed from navigation and the navigation controls are laid out
            ' again.
            _oNavigation.RemoveKey(Id_Contact)
            Navigation_Agencer()

        End If

        Return True
    End Function

    'Fonction de suppression de la fiche d'un contact
    '-------------------------------------------------------------
    Private Function Contact_Saisie_Supprimer() As Boolean
        '-------------------------------------------------------------

        Dim v_Txt_Msg As String
        ' Deletes the contact shown, after confirmation. Pending edits are cancelled, then the
        ' next navigation key is loaded, or the form hides when RemoveCurrentKey reports none
        ' left.
        Dim v_Txt_Titre As String
        Dim v_Nom_Prenom As String

        ' Same "nom, prenom" layout as nom_prenom_contact in the contact list.
        v_Nom_Prenom = row_DetailContact.nom & ", " & row_DetailContact.prenom

        v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0045", "Suppression d'un contact")
        v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0043", "%1 va être supprimé de la liste des contacts.", v_Nom_Prenom) & vbNewLine &
                    _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
        If _WinBox.AffMsg_Question_YesNo(v_Txt_Msg, v_Txt_Titre, MessageBoxIcon.Exclamation) = DialogResult.No Then Return False

        If Not Contact_Data_Supprimer(row_DetailContact.id_contact) Then Return False

        Contact_Saisie_Abandonner()

        If _oNavigation.RemoveCurrentKey() Then
            ' Loading with False writes the log for the contact now shown.
            Contact_Saisie_Charger(False)
        Else
            ' Aucune fiche ne doit rester affichée : on retourne sur la liste
            Hide()
        End If
        Return True

    End Function ' Contact_Saisie_Supprimer

    'Fonction de réactivation de la fiche d'un contact
    '-------------------------------------------------------------
    Private Function Contact_Saisie_Reactiver() As Boolean
        '-------------------------------------------------------------

        If Not Contact_Data_Reactiver(row_DetailContact.id_contact) Then Return False
        ' Edits are cancelled before the reload, so the form shows the stored state of the
        ' reactivated contact.
        Contact_Saisie_Abandonner()

        Contact_Saisie_Charger(False)
        Return True
    End Function ' Contact_Saisie_Reactiver

    '----------------------------------------
    Public Sub Contact_Saisie_Abandonner()
        '----------------------------------------

        '----- Annuler la ligne

        BindingContext(ds_DetailContact.crmd_contact).CancelCurrentEdit()
        _ModeSaisie = eModeSaisie.ConsultationSeule
    End Sub ' Contact_Saisie_Abandonner

    ' ---------------
    ' COUCHE DONNEES
    ' ---------------

    '----------------------------------------
    Private Function Contact_Data_Creer() As Boolean
        '----------------------------------------

        Dim v_Txt_Msg As String
        ' Meta values are copied from the controls, contact and meta are saved together, both
        ' datasets are accepted, then the lists are refreshed. _FormulaireCharge stays False
        ' throughout and is set back to True on both the success and the failure path.
        Dim v_Txt_Titre As String

        '----- Initialiser à faux car les changements d'index du grid
        '----- déclenchent le code de la classe

        _FormulaireCharge = False

        ' Must run before Add_Detail_Contact so _WinMeta.ds_MetaData carries the form's meta
        ' values.
        _WinMeta.Enregistrer_Donnees()

        '---- Ajouter un contact dans le cache

        If _App_Contact.Add_Detail_Contact(ds_DetailContact, _WinMeta.ds_MetaData) Then

            '----- Ajouter le contact dans la liste source avant de reinitialiser le cache
            ds_DetailContact.AcceptChanges()
            _WinMeta.Accepter_Changements()

            ' Runs after AcceptChanges, so the rows merged into ds_ListeContact arrive without
            ' pending changes.
            Contact_Rafraichir_Liste_Update()

            _oBaseCliente.Cache.Rafraichir_Liste_Personnes()

            '----- Rafraichir la liste dans les fiches liste
            ' Contact
            f_Rafraichir_Liste_WPF(eSchemaTable.crmd_contact, row_DetailContact.id_contact)

            ' Societe
            If row_DetailContact.principal Then
                ' The company list row is refreshed only when the new contact is the principal
                ' one.
                f_Rafraichir_Liste_WPF(eSchemaTable.crmd_societe, row_DetailContact.id_societe)
            End If

            '----- Réinitialiser à vrai pour la réception des envois de groupe
            _FormulaireCharge = True

            '----- Synchroniser avec le Messenger
            f_MessengerSynchroniserContact(row_DetailContact.id_contact)

            '----- On a fini
            Return True

        Else

            v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0057", "Création d'un contact")
            v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Contact.ErrorMsg
            _WinBox.AffMsg_Erreur(v_Txt_Msg, v_Txt_Titre)
            _FormulaireCharge = True

            Return False

        End If

    End Function ' Contact_Data_Creer

    ''' <summary>
    ''' Same sequence as Contact_Data_Creer, using Update_Detail_Contact.
    ''' </summary>
    Private Function Contact_Data_Modifier() As Boolean
        '------------------------------------------
        Dim v_Txt_Msg As String
        Dim v_Txt_Titre As String

        '----- Initialiser à faux car les changements d'index du grid
        '----- déclenchent le code de la classe

        _FormulaireCharge = False

        _WinMeta.Enregistrer_Donnees()

        If _App_Contact.Update_Detail_Contact(ds_DetailContact, _WinMeta.ds_MetaData) Then
            ' Mettre à jour le cache

            ds_DetailContact.AcceptChanges()
            _WinMeta.Accepter_Changements()

            f_Rafraichir_Liste_WPF(eSchemaTable.crmd_contact, row_DetailContact.id_contact)
            '----- Rafraichir le contact principal dans le cache et dans la fiche liste
            '  Le contact principal a été remplacé et a fait l'objet d'un rafrachissement de la liste Wpf
            If _App_Contact.Contact_principal_est_remplace Then
                ' A replaced principal contact changes the company's row, so the company list is
                ' refreshed as well.
                f_Rafraichir_Liste_WPF(eSchemaTable.crmd_societe, row_DetailContact.id_societe)
            End If

            '----- Rafraichir la liste dans la fiche liste
            Contact_Rafraichir_Liste_Update()
            ' The person list is rebuilt only when the update layer asks for it. Creation and
            ' deletion always rebuild it.
            If _App_Contact.Raffraichir_Liste_Personnes Then
                _oBaseCliente.Cache.Rafraichir_Liste_Personnes()
            End If

            '----- Synchroniser avec le Messenger
            f_MessengerSynchroniserContact(row_DetailContact.id_contact)

            _FormulaireCharge = True

            Return True

        Else
            v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0060", "Modification d'un contact")
            v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Contact.ErrorMsg
            _WinBox.AffMsg_Erreur(v_Txt_Msg, v_Txt_Titre)
            _FormulaireCharge = True

            Return False

        End If

    End Function ' Contact_Data_Modifier


    Private Function Contact_Data_Supprimer(p_Id_Contact As Integer) As Boolean
        '------------------------------------------

        Dim v_Txt_Msg As String
        ' The contact is read before Remove_Contact because principal and id_societe are still
        ' needed once it is removed. Returns False when the contact is not found or the remove
        ' fails.
        Dim v_Txt_Titre As String

        '----- Lire le contact

        Dim v_ds_DetailContact As New dsContact0
        Dim v_ds_MetaData As New dsMetaData0


        Dim v_oRow_DetailContact As dsContact0.crmd_contactRow = Nothing

        _FormulaireCharge = False

        '----- Charger la ligne Contact. Utilisée pour récupérer les valeurs principales

        _App_Contact.Fill_Detail_Contact(v_ds_DetailContact, v_ds_MetaData, p_Id_Contact)
        If v_ds_DetailContact.crmd_contact.Rows.Count > 0 Then
            v_oRow_DetailContact = v_ds_DetailContact.crmd_contact.Rows(0)
        Else
            _FormulaireCharge = True
            Return False
        End If

        If Not _App_Contact.Remove_Contact(p_Id_Contact) Then
            v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0045", "Suppression d'un contact")
            v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Contact.ErrorMsg
            _WinBox.AffMsg_Erreur(v_Txt_Msg, v_Txt_Titre)
            _FormulaireCharge = True
            Return False
        End If

        ' Sends an unchecked MAJ_Group message for this id, taking the contact out of the
        ' favourites.
        Favoris_Basculer(p_Id_Contact, False)

        '----- Rafraichir la liste dans les fiches liste

        ' Contact
        f_Rafraichir_Liste_WPF(eSchemaTable.crmd_contact, p_Id_Contact)

        ' Societe
        If v_oRow_DetailContact.principal Then
            f_Rafraichir_Liste_WPF(eSchemaTable.crmd_societe, v_oRow_DetailContact.id_societe)
        End If


        '----- Rafraichir la récupération VSA
        Contact_Rafraichir_Liste_Delete(p_Id_Contact)

        _oBaseCliente.Cache.Rafraichir_Liste_Personnes()
        f_MessengerSynchroniserContact(p_Id_Contact)

        _FormulaireCharge = True

        Return True
    End Function ' Contact_Data_Supprimer


    Private Function Contact_Data_Reactiver(p_Id_Contact As Integer) As Boolean
        '------------------------------------------

        Dim v_Txt_Msg As String
        ' After UnRemove_Contact, annule is cleared on the shown row so the form matches the store
        ' until it is reloaded.
        Dim v_Txt_Titre As String

        _FormulaireCharge = False

        If Not _App_Contact.UnRemove_Contact(p_Id_Contact) Then
            v_Txt_Titre = _oLocal.GetText(Asy.IdRes, "_#0335", "Réactivation d'un contact")
            v_Txt_Msg = _oLocal.GetText(Asy.IdRes, "_#0264", "Réactivation impossible") & " : " & _App_Contact.ErrorMsg
            _WinBox.AffMsg_Erreur(v_Txt_Msg, v_Txt_Titre)
            _FormulaireCharge = True
            Return False
        End If
        If Not ReferenceEquals(Nothing, row_DetailContact) Then
            row_DetailContact.annule = False
        End If

        '----- Rafraichir la liste dans les fiches liste

        ' Contact
        f_Rafraichir_Liste_WPF(eSchemaTable.crmd_contact, row_DetailContact.id_contact)

        ' Societe
        If row_DetailContact.principal Then
            f_Rafraichir_Liste_WPF(eSchemaTable.crmd_societe, row_DetailContact.id_societe)
        End If
        Contact_Rafraichir_Liste_UnDelete(p_Id_Contact)
        f_MessengerSynchroniserContact(p_Id_Contact)

        _FormulaireCharge = True

        Return True

    End Function ' Contact_Data_Reactiver


    ' ---------------------------------------------
    ' Rafraichir la liste au retour de la fiche détail
    ' ---------------------------------------------

    ' => La couche de données vient d'être actualisée,
    '    On recharge donc les liste
    Private Sub Contact_Rafraichir_Liste_Update()
        '-----------------------------------------------------
        ' Prérequis :
        '      Contact Principal                        : Create / Update
        '      contact Standard                         : Mise à jour
        '      contact Standard + Contact Pro ou Perso  : Remove
        ' Traitement :
        '      on utilise un pattern commun avec la societe de "Recharger_Contact_principal"
        '      si le principal à été modifié on le realoue,
        '      on fait un Merge avec la ligne Detail du contact
        '      InnerJoin avec la liste
        ' Liste à rafraissir
        '   1/ Ajout d'un contact pré-existant        : rafraichir le contact
        '   2/ Mise à jour d'un contact               : inner join (seul le contact est ajouté plus haut) provisoirement, on verifie si il est principal ou pas
        '   3/ rafraichir la liste de la societe (Contact principal)
        '------------------------------------------------------------------------------

        TopMost = True

        ' Le contact principal a été modifié. On le et on raffiche la liste
        If _App_Contact.Contact_principal_est_remplace Then
            ' A replaced principal affects more than this contact's row, so the whole list is
            ' reloaded into ds_ListeContact through a fresh claAppContact.
            Dim v_App_Contact As New claAppContact(_oBag)
            v_App_Contact.Fill_Liste_Contacts(ds_ListeContact)

        Else ' Sinon on va jouer simplement avec le detail contact
            ' Merge with preserveChanges False overwrites the list row that has the same
            ' id_contact. Detail columns missing from the list are dropped
            ' (MissingSchemaAction.Ignore). The display columns the detail lacks are filled in
            ' just below.
            ds_ListeContact.Merge(ds_DetailContact, False, MissingSchemaAction.Ignore)

            '-- cherche la ligne
            Dim v_Row_ListeContact = ds_ListeContact.crmd_contact.FindByid_contact(row_DetailContact.id_contact)

            '-- Si elle existe (=on dois la rafraichir)
            If v_Row_ListeContact IsNot Nothing Then
                With v_Row_ListeContact
                    '-- champs du Contact
                    .nom_prenom_contact = row_DetailContact.nom & ", " & row_DetailContact.prenom
                    ' Labels come from the combo boxes' current display, so this must run while
                    ' the form still shows the saved contact.
                    .lib_titre = Me.cbo_Titre.SelectedDisplayMember
                    .lib_civilite = Me.cbo_Civilite.SelectedDisplayMember
                    .lib_etablis = _App_Etablis.Get_Lib_Etablis(.id_etablissement)

                    ' When the company is not in ds_ListeSociete, the company fields keep their
                    ' previous values and Set_Filter_Row is not called.
                    Dim v_Societe = ds_ListeSociete.crmd_societe.FindByid_societe(row_DetailContact.id_societe)

                    '-- champs de la societe (Indispensable pour les contact principal)
                    If v_Societe IsNot Nothing Then
                        .lib_societe = v_Societe.lib_societe
                        .id_groupe = v_Societe.id_groupe
                        .id_type_relation = v_Societe.id_type_relation
                        .lib_type_relation = _oCache.LibFix_TypeRelation(v_Societe.id_type_relation)
                        .id_commercial = v_Societe.id_commercial
                        .id_commercial_2 = v_Societe.id_commercial_2
                        .id_commercial_3 = v_Societe.id_commercial_3
                        .id_suivi_affaire = v_Societe.id_suivi_affaire


                        _App_Contact.Set_Filter_Row(v_Row_ListeContact)
                    End If
                    ' Accepts the refreshed row so the list does not report it as a pending
                    ' change.
                    v_Row_ListeContact.AcceptChanges()
                End With
            End If
        End If

        '----- Si ce contact est attaché à une fiche entreprise ouverte, mettre à jour le contact principal
        If ReferenceEquals(Nothing, frmDetailSociete.DefInstance) = False AndAlso
       _App_Contact.Table_Societe_est_modifiee AndAlso
       frmDetailSociete.DefInstance.Visible = True Then
            ' Reached only when Table_Societe_est_modifiee is set. Delete and reactivate reload a
            ' visible company form unconditionally.
            frmDetailSociete.DefInstance.Societe_Externe_Recharger_Contact_Principal()
        End If

        ' TopMost was raised at the start so this form stays above the others while lists and
        ' forms refresh. It is lowered here, then the form is brought to the front.
        TopMost = False

        Me.BringToFront()

    End Sub ' Contact_Rafraichir_Liste_Update

    ' => La couche de données vient d'être actualisée,
    '    On adapte la liste
    Private Sub Contact_Rafraichir_Liste_Delete(Id_Contact As Integer)
        '-----------------------------------------------------
        TopMost = True
        ' The row stays in the list, flagged annule and detached from its company, site, group and
        ' relation. principal and email_pro are cleared too.
        Dim v_row_ListeContact = ds_ListeContact.crmd_contact.FindByid_contact(Id_Contact)
        If v_row_ListeContact IsNot Nothing Then
            ' Mise à jour de la ligne détail de la liste
            With v_row_ListeContact

                .annule = True

                .id_societe = 0
                .lib_societe = ""
                .id_etablissement = 0
                .lib_etablis = ""
                .principal = False
                .principal_etablis = False
                .id_groupe = 0
                .id_type_relation = 0
                .lib_type_relation = ""
                .email_pro = ""

                ' Accepts every pending change in ds_ListeContact, not only this row.
                ds_ListeContact.AcceptChanges()

            End With
        End If
        TopMost = False
        '----- Si ce contact est attaché à une fiche entreprise ouverte, mettre à jour le contact principal
        If ReferenceEquals(Nothing, frmDetailSociete.DefInstance) = False AndAlso
       frmDetailSociete.DefInstance.Visible = True Then
            frmDetailSociete.DefInstance.Societe_Externe_Recharger_Contact_Principal()
        End If
        Me.BringToFront()

    End Sub ' Contact_Rafraichir_Liste_Delete

    ''' <summary>
    ''' Only annule is cleared on the list row. Company and site fields blanked by
    ''' Contact_Rafraichir_Liste_Delete are not restored here.
    ''' </summary>
    Private Sub Contact_Rafraichir_Liste_UnDelete(Id_Contact As Integer)
        TopMost = True
        ' Mise à jour de la ligne détail de la liste
        Dim v_row_ListeContact = ds_ListeContact.crmd_contact.FindByid_contact(Id_Contact)
        If v_row_ListeContact IsNot Nothing Then
            v_row_ListeContact.annule = False
            ds_ListeContact.AcceptChanges()
        End If
        TopMost = False
        If ReferenceEquals(Nothing, frmDetailSociete.DefInstance) = False AndAlso
         frmDetailSociete.DefInstance.Visible = True Then
            frmDetailSociete.DefInstance.Societe_Externe_Recharger_Contact_Principal()
        End If

        Me.BringToFront()

    End Sub ' Contact_Rafraichir_Liste_UnDelete

    '-----------------------------------------------------------------
    ' OPERATIONS POST BASES REUTILISABLES POUR D'AUTRES FORMULAIRES
    '-----------------------------------------------------------------

    'Endroit ou les opérations sont centralisés après l'ajout ou modif ou suppr d'une fiche contact
    ' aux bases pour toutes organiser les actions apres, ne pas les dupliquer partout.

    '---------------------------------------------------------------
    Private Sub Favoris_Basculer(ByVal p_Id_Contact As Integer, ByVal p_Ajouter As Boolean)
        '---------------------------------------------------------------

        Dim v_Msg As New claMessengerSelection(eSchemaTable.Aucune, -1)
        ' Checked carries p_Ajouter: True adds the contact to the favourites, False removes it.
        v_Msg.Id_Table = eSchemaTable.crmd_contact
        v_Msg.Checked = p_Ajouter
        v_Msg.ItemList.Add(p_Id_Contact, "", False)
        Messenger.Default.Send(v_Msg, eMessengerContext.MAJ_Group)

    End Sub ' Favoris_Basculer


    '------------------------------
    Private Sub Recents_Basculer()
        '------------------------------

        ' Met à jour la date de consultation et bascule 'Récent' dans le messenger (eMessengerContext.Record)
        _App_Contact.Update_Date_consultation(row_DetailContact.id_contact)

        ' Same message shape as Favoris_Basculer, always checked, sent in the Record context.
        Dim v_Msg As New claMessengerSelection(eSchemaTable.Aucune, -1)
        v_Msg.Id_Table = eSchemaTable.crmd_contact
        v_Msg.Checked = True
        v_Msg.ItemList.Add(row_DetailContact.id_contact, "", False)
        Messenger.Default.Send(v_Msg, eMessengerContext.Record)

    End Sub ' Recents_Basculer

    Public Sub Etablis_plug_formulaire_detail()
        ' Creates and initialises the site form when none exists. The block below expects
        ' DefInstance to be set afterwards.
        If frmDetailEtablis.DefInstance Is Nothing Then
            Dim v_frmDetailEtablis As New frmDetailEtablis
            v_frmDetailEtablis.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        With frmDetailEtablis.DefInstance
            ' The site form shares this form's contact and company datasets by reference. Its own
            ' site and opportunity lists are cleared.
            .ds_ListeEtablis = Nothing
            .ds_ListeContact = ds_ListeContact
            .ds_ListeSociete = ds_ListeSociete
            .ds_ListeOpport_Soc = Nothing
        End With

    End Sub ' Etablis_plug_formulaire_detail

    Public Sub Etablis_show_formulaire_detail()
        With frmDetailEtablis.DefInstance
            ' Requires Etablis_plug_formulaire_detail to have run so that DefInstance exists. A
            ' minimised form is only restored and not shown again.
            If .WindowState = FormWindowState.Minimized Then
                .WindowState = FormWindowState.Normal
            Else
                .Show()
            End If

            .BringToFront()
        End With
    End Sub ' Etablis_show_formulaire_detail

#End Region

End Class
