' Runs a modal dialog for creating or editing one partnership row of an opportunity, held in a
' private single-table dataset whose first row backs the form. The caller fills the public ids and
' lists, calls Formulaire_Configurer with the bag and a mode to either build a new row or load an
' existing one, then shows the form. Every exit goes through Close, and OnClosing picks the
' outcome from the button flags and the mode: abandon with Abort, save with OK or Ignore, or
' refuse the close when validation or saving fails. The société and contact boxes are filled by
' picker dialogs rather than by binding, and their left buttons request a zoom by setting an id
' and closing as if OK was clicked.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Controls
Imports CalreVo.Kernel

Public Class frmDialogOpportPart

    ''' <summary>
    ''' Opportunity the new partnership is created under; read only when building a new row.
    ''' </summary>
    Public _Id_Opport As Integer = 0
    ''' <summary>
    ''' Partnership loaded when the form is configured in any mode other than creation.
    ''' </summary>
    Public _Id_Opport_Part As Integer = 0
    ''' <summary>
    ''' Set to the row's société id when its left button asks for a zoom, so it is still non-zero
    ''' after the dialog closes; reset to 0 on configuration and whenever a close is refused.
    ''' </summary>
    Public _Id_Societe_Zoom As Integer = 0
    Public _Id_Contact_Zoom As Integer = 0
    ''' <summary>
    ''' Lists handed to the picker dialogs; ds_ListeContact is also used to turn a contact id into a
    ''' display name.
    ''' </summary>
    Public ds_ListeSociete As dsSociete1
    Public ds_ListeContact As dsContact1

#Region "Declaration Variable Formulaire"
    Private _oBag As claBag
    ''' <summary>
    ''' Dataset owned by this form; its first crmd_opport_part row is the record being edited, and
    ''' row_DetailOpportPart points at it.
    ''' </summary>
    Private ds_DetailOpportPart As dsOpportPart0
    Private row_DetailOpportPart As dsOpportPart0.crmd_opport_partRow

    Private _App_OpportPart As claAppOpportPart
    Private _App_Societe As claAppSociete
    Private _App_Contact As claAppContact

    ''' <summary>
    ''' False while rows are being created, loaded, saved or rolled back; the picker and zoom
    ''' handlers do nothing until it is True.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False     ' Formulaire en cours de chargement
    ''' <summary>
    ''' Creer_Mode after a new row is built; loading an existing row sets Supprimer_Mode, and any
    ''' mode other than Creer_Mode takes the update path when saving.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' Set only after the business layer accepts an insert or update; it makes OnClosing return OK
    ''' instead of Ignore.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False	' Indique si la saisie a eu lieu
    Private _Btn_OK_clic As Boolean = False	' Indique si l'utilisateur à cliqué sur le boutton OK
    Private _Btn_Escape_clic As Boolean = False	' Indique si l'utilisateur à cliqué sur le boutton ESCAPE

    ' Objet pour affichage popup
    Private _ToolTip As New ToolTip
    Private _oVSCtlManager As New VSCtlManager

#End Region

#Region "FORMULAIRE VIRTUEL"

#Region "Event Windows Form"

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' Escape is handled like the Annuler button: the flag makes OnClosing discard the edit instead
    ''' of saving it.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The order of the tests matters: Escape or Annuler always discards; closing a new row without
    ''' OK discards it too; anything else tries to save, asking first only when OK was not clicked.
    ''' Example: editing an existing row and closing with the title bar button saves with
    ''' p_Confirmer True, and answering No rolls the row back and closes with Ignore.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If _Btn_Escape_clic Then
            Opport_Part_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort

        ElseIf _Btn_OK_clic = False AndAlso _ModeSaisie = eModeSaisie.Creer_Mode Then
            Opport_Part_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort

        ElseIf Opport_Part_Saisie_Enregistrer(Not _Btn_OK_clic) Then
            Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Ignore)

        Else
            ' Validation or saving failed: keep the form open and clear the OK flag and any
            ' pending zoom, so the next close is judged afresh.
            _Btn_OK_clic = False
            _Id_Societe_Zoom = 0
            _Id_Contact_Zoom = 0
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Formulaire Initialisations"

    ''' <summary>
    ''' Runs once from the constructor to set up the tooltip, the empty dataset, the labels and the
    ''' bindings; the record itself is attached later by Formulaire_Configurer.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        ' Initialisation du PopUp
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        ' Initialisation du mode en cours
        _ModeSaisie = eModeSaisie.Detail_Mode

        ' Création d'un dataset indépendant pour le détail 
        ds_DetailOpportPart = New dsOpportPart0
        ds_DetailOpportPart.crmd_opport_part.IdentifyColumns()

        Formulaire_Localiser()
        Formulaire_Charger_ComboBox()
        Formulaire_Plug_Champs()


    End Sub

    ''' <summary>
    ''' Must be called before showing the form. It resets the per-opening flags, builds the business
    ''' objects on the bag, then creates or loads the row; False means loading failed and the form
    ''' has been hidden.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, _
                                        ByVal p_Mode As eModeSaisie) As Boolean

        _oBag = p_oBag
        _SaisieEnregistree = False
        _Btn_Escape_clic = False
        _Id_Societe_Zoom = 0                      ' Renseigne si zoom demander sur les action
        _Id_Contact_Zoom = 0

        _App_OpportPart = New claAppOpportPart(_oBag)
        _App_Societe = New claAppSociete(_oBag)
        _App_Contact = New claAppContact(_oBag)


        If p_Mode = eModeSaisie.Creer_Mode Then
            Return Opport_Part_Saisie_Initialiser()
        Else
            Return Opport_Part_Saisie_Charger()
        End If

    End Function

#End Region

#Region "Formulaire Localisation"

    ''' <summary>
    ''' Each label comes from g_Local by resource key, with the French text passed alongside as the
    ''' fallback.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        ' WRITE HERE CONTROLS TO LOCALIZE ... ONLY CONTROLS WITH TEXT PROPERTY

        ' ==========================================================
        ' ONGLET : INFOS
        '---------

        txt_Objet_Part.LabelText = g_Local.GetText(Asy.IdRes, "_#0129", "Objet")

        txt_Lib_Societe.LabelText = g_Local.GetText(Asy.IdRes, "_#0286", "Societé")
        txt_Lib_Contact.LabelText = g_Local.GetText(Asy.IdRes, "_#0041", "Contact")

        txt_Memo_Part.LabelText = g_Local.GetText(Asy.IdRes, "_#0445", "Mémo")

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

    End Sub

    ''' <summary>
    ''' Only the object and memo boxes are bound; the société and contact boxes show names set by
    ''' code, because the row holds only their ids.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()
        ' associe les champs du formulaire à son datasource
        Me.txt_Objet_Part.BindData(ds_DetailOpportPart, "crmd_Opport_Part.objet_Part")

        Me.txt_Memo_Part.BindData(ds_DetailOpportPart, "crmd_Opport_Part.memo_Part")


        Me.txt_Lib_Societe.ToolTip = _ToolTip
        Me.txt_Lib_Contact.ToolTip = _ToolTip

    End Sub

    Private Sub Formulaire_Charger_ComboBox()
    End Sub

    ''' <summary>
    ''' Left (zoom) buttons are enabled only for an id above 0, and the contact picker only once a
    ''' société is chosen, since that picker is given the row's société id. Example: id_societe = 5
    ''' and id_contact = 0 give société zoom on, contact zoom off, contact picker on.
    ''' </summary>
    Private Sub Formulaire_Verrouiller_Picker()
        txt_Lib_Societe.LbtnEnabled = (row_DetailOpportPart.id_societe > 0)
     
        txt_Lib_Contact.LbtnEnabled = (row_DetailOpportPart.id_contact > 0)
        txt_Lib_Contact.RbtnEnabled = (row_DetailOpportPart.id_societe > 0)

    End Sub

#End Region

#Region "Opportunité Partie Saisie"

    ''' <summary>
    ''' The business layer creates the new row under _Id_Opport and the form binds to row 0; unlike
    ''' loading, no AcceptChanges follows, so the row stays pending until it is saved or rejected.
    ''' </summary>
    Private Function Opport_Part_Saisie_Initialiser() As Boolean
        _FormulaireCharge = False

        ' Creer un nouveaux partenatiat pour cette opportunité
        _App_OpportPart.New_Detail_Opport_Part(ds_DetailOpportPart, _Id_Opport)
        ' Le formulaire est bindé sur la première ligne de la table
        row_DetailOpportPart = DirectCast(ds_DetailOpportPart.crmd_opport_part.Rows(0), dsOpportPart0.crmd_opport_partRow)

        Opport_Part_Saisie_Charger_Complements()

        _ModeSaisie = eModeSaisie.Creer_Mode
        _FormulaireCharge = True
        BindingContext(ds_DetailOpportPart.crmd_opport_part).Position = 0
        Formulaire_Verrouiller_Picker()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0191", "Nouveau Partenariat")

        ' Positionnement par defaut du focus
        Me.ActiveControl = txt_Objet_Part      ' Defini sur quel controle sera positionner le cursor a l'ouverture du formulaire

        Return True
    End Function


    ''' <summary>
    ''' Two failures are reported and end with False: the fill call itself failing, or it returning
    ''' no row for _Id_Opport_Part.
    ''' </summary>
    Private Function Opport_Part_Saisie_Charger() As Boolean
        _FormulaireCharge = False

        ' Charger le détail de l'partenariat
        If _App_OpportPart.Fill_Detail_Opport_Part(ds_DetailOpportPart, _Id_Opport_Part) = False Then
            MsgBox("Internal Error : " & _App_OpportPart.ErrorMsg, MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide()
            Return False
        End If

        If ds_DetailOpportPart.crmd_opport_part.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Opport Part' Not Found", MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide()
            Return False
        End If


        ' Le formulaire est connecté à la premiere ligne du dataset.
        row_DetailOpportPart = DirectCast(ds_DetailOpportPart.crmd_opport_part.Rows(0), dsOpportPart0.crmd_opport_partRow)

        Opport_Part_Saisie_Charger_Complements()

        _ModeSaisie = eModeSaisie.Supprimer_Mode            ' Mode Supprimer 
        _FormulaireCharge = True
        ' Accepting changes marks the freshly loaded row as unchanged, so HasChanges at save time
        ' sees only the user's edits.
        ds_DetailOpportPart.AcceptChanges()
        BindingContext(ds_DetailOpportPart.crmd_opport_part).Position = 0
        Formulaire_Verrouiller_Picker()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0192", "Partenariat") + " #" & row_DetailOpportPart.id_opport_part


        Return True         ' Affichage du formulaire

    End Function


    ''' <summary>
    ''' Fills the two display boxes from the row ids: the société label from the société business
    ''' object, and the contact name looked up in ds_ListeContact.
    ''' </summary>
    Private Sub Opport_Part_Saisie_Charger_Complements()

        Dim oElementSociete As claElementSociete

        ' Charger le partenariat : Societe 
        oElementSociete = _App_Societe.Get_Element_Societe(row_DetailOpportPart.id_societe)
        txt_Lib_Societe.BoxText = oElementSociete.Libelle

        ' Charger le partenariat : Contact Partenariat/Société
        txt_Lib_Contact.BoxText = _App_Contact.Get_Nom_Prenom_Contact(ds_ListeContact, row_DetailOpportPart.id_contact)

    End Sub


    ''' <summary>
    ''' Runs the VSCtlManager checks over the form's controls; False stops the save and keeps the
    ''' form open.
    ''' </summary>
    Private Function Opport_Part_Saisie_Valider() As Boolean
        ' Validation des valeurs saisies par l'utilisateur

        ' Règles de validations des champs saisie non traitées par le binding
        If _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) = False Then
            Return False
        End If


        Return True

    End Function


    ''' <summary>
    ''' True means the form may close (saved, nothing to save, or the user declined); False means
    ''' validation or the database call failed. With p_Confirmer the user is asked first, and
    ''' answering No rolls the dataset back and still returns True, so OnClosing sets Ignore.
    ''' </summary>
    Private Function Opport_Part_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        If Opport_Part_Saisie_Valider() = False Then
            Return False
        End If

        ' Recopier les zones saisie dans le record en cours
        BindingContext(ds_DetailOpportPart.crmd_opport_part).EndCurrentEdit()

        If _ModeSaisie = eModeSaisie.Creer_Mode Then

            If p_Confirmer Then
                Dim vcMsg As String = g_Local.GetText(Asy.IdRes, "_#0193", "Création d'un Partenariat")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0194", "Voulez-vous enregistrer le nouveau Partenariat ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, vcMsg) = MsgBoxResult.No Then
                    ' Annule modifications et repaso aplication
                    Opport_Part_Data_Annuler()
                    Return True
                End If
            End If

            Return Opport_Part_Data_Creer()

        Else

            ' Unchanged existing row: nothing is written and _SaisieEnregistree stays False, which
            ' gives Ignore.
            If DatasetTools.HasChanges(ds_DetailOpportPart) = False Then
                ' Aucun champ n'a été modifié par l'utilisateur
                Return True
            End If

            If p_Confirmer Then

                Dim vcMsg As String = g_Local.GetText(Asy.IdRes, "_#0195", "Modification d'un Partenariat")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0196", "Voulez-vous enregistrer les modifications apportées à ce Partenariat ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, vcMsg) = MsgBoxResult.No Then
                    ' Annule modifications et repaso aplication
                    Opport_Part_Data_Annuler()
                    Return True
                End If

            End If

            Return Opport_Part_Data_Modifier()

        End If

    End Function


    ''' <summary>
    ''' Cancels the binding's pending edit first, then rejects all dataset changes, so no partial
    ''' edit survives.
    ''' </summary>
    Private Sub Opport_Part_Saisie_Abandonner()
        ' Annuler les modifications dans la ligne en cours
        BindingContext(ds_DetailOpportPart.crmd_opport_part).CancelCurrentEdit()

        ' Annuler les modifications dans le dataset
        Opport_Part_Data_Annuler()
    End Sub

#End Region

#Region "Opportunité Partie Data"

    ''' <summary>
    ''' On success the changes are accepted, so a later RejectChanges leaves the saved row as it is;
    ''' on failure the message carries the business layer's ErrorMsg, and False keeps the dialog
    ''' open.
    ''' </summary>
    Private Function Opport_Part_Data_Creer() As Boolean
        _FormulaireCharge = False

        If _App_OpportPart.Add_Detail_Opport_Part(ds_DetailOpportPart) Then
            ds_DetailOpportPart.AcceptChanges()
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            Dim vcMsg As String = g_Local.GetText(Asy.IdRes, "_#0193", "Création d'un Partenariat")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") + " : " + _App_OpportPart.ErrorMsg, MsgBoxStyle.Critical, vcMsg)
            _FormulaireCharge = True
            Return False        ' Creation impossible de l'element
        End If

    End Function

    ''' <summary>
    ''' Same pattern as creation, using the update call and its own error title.
    ''' </summary>
    Private Function Opport_Part_Data_Modifier() As Boolean
        _FormulaireCharge = False

        If _App_OpportPart.Update_Detail_Opport_Part(ds_DetailOpportPart) Then
            ds_DetailOpportPart.AcceptChanges()
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            Dim vcMsg As String = g_Local.GetText(Asy.IdRes, "_#0195", "Modification d'un Partenariat")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") + " : " + _App_OpportPart.ErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, vcMsg)
            _FormulaireCharge = True
            Return False
        End If

    End Function


    ''' <summary>
    ''' Rejecting changes restores every row to its last accepted state, for example the values
    ''' loaded by Opport_Part_Saisie_Charger.
    ''' </summary>
    Private Sub Opport_Part_Data_Annuler()
        _FormulaireCharge = False
        ds_DetailOpportPart.RejectChanges()
        _FormulaireCharge = True
    End Sub

#End Region

#Region "Formulaire Entité Liée"

#Region "Entité Liée"

    ''' <summary>
    ''' Zoom: records the société id and closes through the OK path, so the row is saved first; if
    ''' saving fails, OnClosing clears the zoom id again.
    ''' </summary>
    Private Sub txt_lib_societe_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Societe.LeftButtonClick
        If _FormulaireCharge AndAlso row_DetailOpportPart.id_societe > 0 Then
            _Id_Societe_Zoom = row_DetailOpportPart.id_societe
            Me.btn_OK_Click(Me, New EventArgs)
        End If
    End Sub
    ''' <summary>
    ''' Picks a partner société. Choosing a different société clears the contact to 0 and refreshes
    ''' its label, since the contact goes with the société; the picker buttons are then
    ''' re-evaluated.
    ''' </summary>
    Private Sub txt_Lib_Societe_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Societe.RightButtonClick
        If _FormulaireCharge Then
            Dim oFrm As New frmPickerSociete()
            oFrm.ds_ListeSociete = ds_ListeSociete
            oFrm._Option_Voir_Id_zero = False
            oFrm._Option_Id_Type_Relation = eSchemaTypeRelation.Type_Relation_Partenaire
            oFrm.StartPosition = FormStartPosition.CenterParent

            oFrm.Formulaire_Configurer()
            If oFrm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If row_DetailOpportPart.id_societe <> oFrm._Id_Choisi Then
                    ' La societé a changer, on vide le contact
                    row_DetailOpportPart.id_contact = 0
                    txt_Lib_Contact.BoxText = _App_Contact.Get_Nom_Prenom_Contact(ds_ListeContact, row_DetailOpportPart.id_contact)
                End If
                row_DetailOpportPart.id_societe = oFrm._Id_Choisi
                txt_Lib_Societe.BoxText = oFrm._Lib_Choisi

                Formulaire_Verrouiller_Picker()
                Me.Select(True, True)
            End If
            oFrm.Dispose()
            oFrm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Zoom on the contact, with the same save-then-close behaviour as the société zoom.
    ''' </summary>
    Private Sub txt_Lib_Contact_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Contact.LeftButtonClick
        If _FormulaireCharge AndAlso row_DetailOpportPart.id_contact > 0 Then
            _Id_Contact_Zoom = row_DetailOpportPart.id_contact
            Me.btn_OK_Click(Me, New EventArgs)
        End If
    End Sub
    ''' <summary>
    ''' The contact picker receives the row's current société id; the chosen contact id and label
    ''' are copied into the row and the box.
    ''' </summary>
    Private Sub txt_Lib_Contact_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Contact.RightButtonClick
        If _FormulaireCharge Then
            Dim oFrm As New frmPickerContact()
            oFrm.ds_ListeContact = Me.ds_ListeContact
            oFrm._Id_Societe = row_DetailOpportPart.id_societe
            oFrm.StartPosition = FormStartPosition.CenterParent

            oFrm.Formulaire_Configurer()
            If oFrm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                row_DetailOpportPart.id_contact = oFrm._Id_Choisi
                txt_Lib_Contact.BoxText = oFrm._Lib_Choisi

                Formulaire_Verrouiller_Picker()
                Me.Select(True, True)
            End If
            oFrm.Dispose()
            oFrm = Nothing
        End If
    End Sub

#End Region

#End Region

#Region "Formulaire Bouton"

#Region "Bouton Validation"


    ''' <summary>
    ''' Setting the flag before Close lets OnClosing save without asking for confirmation.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' OK Clique
        _Btn_OK_clic = True
        Me.Close()     ' Cause ValidateForm
    End Sub

#End Region

#Region "Bouton Détruire"

    ''' <summary>
    ''' Same as Escape: the flag makes OnClosing discard the changes and set Abort.
    ''' </summary>
    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        ' ANNULER Cliqué
        _Btn_Escape_clic = True
        Me.Close()     ' Cause ValidateForm
    End Sub

#End Region

#End Region


#End Region

End Class
