#Region "Imports"

Imports System.ComponentModel
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

#End Region

''' <summary>
''' Dialog for one product or service line of an opportunity. The caller sets the public ids, calls
''' Formulaire_Configurer, shows the dialog, and reads DialogResult: OK means saved, Cancel means
''' nothing was saved, Abort means the input was dropped.
''' </summary>
Public Class frmDialogOpportProd

#Region " Membres formulaire "

    ''' <summary>
    ''' The caller must set these before Formulaire_Configurer. Creation reads _Id_Opport and
    ''' _Ordre, and modification reads _Id_Opport_prod.
    ''' </summary>
    Public _Id_Opport As Integer = 0
    Public _Id_Opport_prod As Integer = 0
    Public _Ordre As Integer = 0

#End Region

#Region " Private members "

    '-- Gestion des données
    Private _oBag As claBag
    Private ds_DetailOpportProd As dsOpportProd0
    Private row_DetailOpportProd As dsOpportProd0.crmd_opport_prodRow
    Private _App_OpportProd As claAppOpportProd

    '-- Gestion des états
    Private _FormulaireCharge As Boolean = False
    Private _ModeSaisie As eModeSaisie
    Private _SaisieEnregistree As Boolean = False
    ''' <summary>
    ''' These flags tell OnClosing how the close started. Neither set means the X button or another
    ''' Close call.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    '-- Controles
    Private _ToolTip As New ToolTip()
    Private _oVSCtlManager As New VSCtlManager

#End Region

#Region " Constructeurs, destructeur "

    '************************************************************************************************************
    '*  Constructeur
    '************************************************************************************************************
    Public Sub New()
        '-- Requis par  Windows Form Designer.
        InitializeComponent()

        '-- Initialiser le formulaire
        Formulaire_Initialiser()

    End Sub

#End Region

#Region " Evènements de form "

    '************************************************************************************************************
    '*                                 TOUCHE DE FORM ENFONCEE
    '*
    '* -> Echap : pour annuler la saisie 
    '*REM: Require  FORM.KeyPreview = TRUE 
    '************************************************************************************************************
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                ' This is only reached because KeyPreview is True in the designer. Without it,
                ' controls would take Escape and the form would never see it.
                _Btn_Escape_clic = True
                Me.Close()
        End Select
    End Sub

    '************************************************************************************************************
    '*                                 1) FERMETURE DU FORMULAIRE
    '*
    '* -> Bouton 'ESCAPE' enfoncé : enregistre OU abandonne, puis femeture
    '* -> Bouton 'X' enfoncé      : enregistre OU abandonne ET annule  FERMETURE
    '* -> Annulation FERMETURE    : dans la procédure appelante                 
    '************************************************************************************************************
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        ' Escape and Annuler both set this flag, so both drop the input without asking, whatever
        ' the mode.
        If _Btn_Escape_clic Then
            '-- ESCAPE ==> abandon saisie + fermer
            Opport_prod_Saisie_Abandonner()
            ' Abort is set here, not Cancel, so the caller can tell a dropped input from a close
            ' where nothing needed saving. It also replaces the Cancel set on btn_Annuler in the
            ' designer.
            Me.DialogResult = Windows.Forms.DialogResult.Abort
          
        ElseIf _Btn_OK_clic = False AndAlso _ModeSaisie = eModeSaisie.msCREATION Then
            '-- Annuler ou Fermer alors qu'on est en mode création ==> abandon 
            Opport_prod_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            
        Else
            '-- Enregistrer alors qu'on est en mode création ou modification
            If Opport_prod_Saisie_Enregistrer(_Btn_OK_clic = False) Then
                ' OK only if something was stored. No changes, or a No answer to the prompt, still
                ' closes, but with Cancel.
                Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Cancel)
            Else
                '-- On annule la fermeture
                _Btn_OK_clic = False
                ' A failed check or save keeps the dialog open with the input intact, so the user
                ' can correct it or retry.
                e.Cancel = True
            End If
        End If

    End Sub

#End Region

#Region " Formulaire : Méthodes privées "

    '************************************************************************************************************
    '* Initialiser le formulaire de saisie 
    '* -> Localisation
    '* -> Bindings usuels
    '* -> Ensembles de données 
    '************************************************************************************************************
    Private Sub Formulaire_Initialiser()

        '-- Tooltips
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        '-- Initialiser les variables membres
        _ModeSaisie = eModeSaisie.msAUCUN

        '-- Initialiser les ensembles de données
        ds_DetailOpportProd = New dsOpportProd0()
        ds_DetailOpportProd.crmd_opport_prod.IdentifyColumns()

        '-- Localiser les libellés des composants d'écran
        Formulaire_Localiser()

        '-- Charger les listes déroulantes de l'écran
        Formulaire_Charger_ComboBox()

        '-- Initialiser les composants
        Formulaire_Plug_Champs()

    End Sub

    '************************************************************************************************************
    '* Configurer le Formulaire : initialisation des membres
    '* 
    '* REM : les combos produit et niv d'intérêt du ds de cache deviennent  
    '********      indisponibles à cause du filtre appliqué sur le ds de détail
    '************************************************************************************************************
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Mode As eModeSaisie) As Boolean

        '-- Garder une réf sur le Bag de travail
        _oBag = p_oBag

        '-- Initialiser les variables membres
        _SaisieEnregistree = False

        '-- Lire puis afficher les données à l'aide de la couche 'Application'
        _App_OpportProd = New claAppOpportProd(_oBag)

        ' Both paths return False when there is nothing to edit. The caller should then not show
        ' the dialog.
        If p_Mode = eModeSaisie.msCREATION Then
            Formulaire_Configurer = Opport_Prod_Saisie_Initialiser()
        Else
            Formulaire_Configurer = Opport_Prod_Saisie_Charger()
        End If

    End Function

    '************************************************************************************************************
    '* Localiser les libellés des composants d'écran
    '*
    '************************************************************************************************************
    Private Sub Formulaire_Localiser()

        cbo_Produit_serv.LabelText = g_Local.GetText(Asy.IdRes, "_#0451", "Produit ou Service")
        cbo_Niv_interet.LabelText = g_Local.GetText(Asy.IdRes, "_#0152", "Niveau d'intérêt")
        txt_Memo_Prod.LabelText = g_Local.GetText(Asy.IdRes, "_#0445", "Mémo")

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

    End Sub
    '************************************************************************************************************
    '* Plug des champs du formulaire
    '*
    '************************************************************************************************************
    Private Sub Formulaire_Plug_Champs()

        ' The binding paths must match the table and column names of dsOpportProd0. A wrong name
        ' fails only when the binding is made at run time.
        cbo_Produit_serv.BindData(ds_DetailOpportProd, "crmd_opport_prod.id_produit_serv")
        cbo_Niv_interet.BindData(ds_DetailOpportProd, "crmd_opport_prod.id_niv_interet")

        txt_Memo_Prod.BindData(ds_DetailOpportProd, "crmd_opport_prod.memo_prod")

    End Sub

    '************************************************************************************************************
    '* 
    '* Charger les listes déroulantes de l'écran
    '* REM : Couche Application OK
    '************************************************************************************************************
    Private Sub Formulaire_Charger_ComboBox()

        With cbo_Produit_serv
            ' The lists point at the shared cache tables, not copies, so they show whatever the
            ' cache holds when the form is built.
            .DataSource = g_AppLayer.Cache.ds_ProduitServ.crmp_produit_serv
            .DisplayMember = "lib_produit_serv"
            .ValueMember = "id_produit_serv"
        End With

        With cbo_Niv_interet
            .DataSource = g_AppLayer.Cache.ds_NivInteret.crmp_niv_interet
            .DisplayMember = "lib_niv_interet"
            .ValueMember = "id_niv_interet"
        End With

    End Sub

    '************************************************************************************************************
    '* Initialisation saisie d'une nouvelle opport_prod
    '*
    '************************************************************************************************************
    Private Function Opport_Prod_Saisie_Initialiser() As Boolean

        Dim Titre As String

        With g_AppLayer.Cache
            ' Creation selects item 0 of the product list below and stores its id. Both cache
            ' tables therefore need at least one row, or creation is refused with a message.
            If .ds_ProduitServ.crmp_produit_serv.Rows.Count = 0 Then
                Titre = g_Local.GetText(Asy.IdRes, "_#0198", "Création d'un Produit ou service")
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _
                       g_Local.GetText(Asy.IdRes, "_#0199", "La table des produits et services est vide"), MsgBoxStyle.Critical, Titre)
                Return False
            ElseIf .ds_NivInteret.crmp_niv_interet.Rows.Count = 0 Then
                Titre = g_Local.GetText(Asy.IdRes, "_#0198", "Création d'un Produit ou service")
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _
                       g_Local.GetText(Asy.IdRes, "_#0200", "La table des niveaux d'intérêt est vide"), MsgBoxStyle.Critical, Titre)
                Return False
            End If
        End With


        '--******************************
        '-- Nouvelle opportunité
        '--******************************
        _FormulaireCharge = False

        '-- Nouveau détail opport prod
        _App_OpportProd.New_Detail_opport_prod(ds_DetailOpportProd, _Id_Opport)

        '-- Alimenter les champs clés  + l'ordre
        row_DetailOpportProd = CType(ds_DetailOpportProd.crmd_opport_prod.Rows(0), ReflexClient.Common.dsOpportProd0.crmd_opport_prodRow)
        ' New rows take their order from _Ordre as set by the caller. This dialog never computes
        ' it.
        row_DetailOpportProd.ordre_interet = _Ordre

        '-- Charger le produit service par défaut
        cbo_Produit_serv.SelectedIndex = 0

        ' The default product id is written straight into the row, so a new line already holds a
        ' product even if the user never touches the list.
        row_DetailOpportProd.id_produit_serv = CType(cbo_Produit_serv.SelectedValueMember, Short)
        '--******************************

        _ModeSaisie = eModeSaisie.msCREATION
        _FormulaireCharge = True

        '-- Sélectionner la ligne pour maj du titre 
        BindingContext.Item(ds_DetailOpportProd.crmd_opport_prod).Position = 0

        '--******************************
        '-- Mise à jour Info utilisateur
        '--******************************

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0201", "Nouveau Produit ou service")

        Me.ActiveControl = cbo_Produit_serv

        Return True

    End Function

    '************************************************************************************************************
    '* Charger les données à l'aide de la couche 'Application'
    '* Afficher les données lues à l'aide de la couche 'Présentation'
    '************************************************************************************************************
    Private Function Opport_Prod_Saisie_Charger() As Boolean

        _FormulaireCharge = False

        ' A failed read and a missing row are both fatal. The form is hidden if already shown, and
        ' False tells the caller to give up.
        If _App_OpportProd.Fill_Detail_opport_prod(ds_DetailOpportProd, _Id_Opport_prod) = False Then
            MsgBox("Internal Error : " & _App_OpportProd.ErrorMsg, MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide()
            Return False
        ElseIf ds_DetailOpportProd.crmd_opport_prod.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Opport Prod' Not Found", MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide()
            Return False
        End If

        '-- Mémoriser la ligne produit fille courante 
        row_DetailOpportProd = CType(ds_DetailOpportProd.crmd_opport_prod.Rows(0), ReflexClient.Common.dsOpportProd0.crmd_opport_prodRow)

        _ModeSaisie = eModeSaisie.msMODIFICATION

        ' The AcceptChanges below makes the loaded row the baseline. HasChanges compares against
        ' it and RejectChanges returns to it, so an unchanged record is not sent again.
        _FormulaireCharge = True

        '-- Parfaire init tables 
        ds_DetailOpportProd.AcceptChanges()

        '-- Sélectionner la ligne de détail pour maj du titre 
        BindingContext.Item(ds_DetailOpportProd.crmd_opport_prod).Position = 0

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0157", "Ligne de Produit") & " #" & row_DetailOpportProd.id_opport_prod

        Return True

    End Function

    '************************************************************************************************************
    '* Valider la saisie 
    '* -> Utilise le gestionnaire de contrôles VSCtlManager de la librairie de contrôles
    '************************************************************************************************************
    Private Function Opport_prod_Saisie_Valider() As Boolean
        ' Validation comes before EndCurrentEdit, so invalid text is never pushed into the row.
        ' The False return makes OnClosing cancel the close.
        If _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) = False Then
            Return False
        Else
            Return True
        End If
    End Function

    '************************************************************************************************************
    '* Enregistrer ou non les saisies de la fenêtre fille
    '* Afficher les erreurs avertissements : à l'aide de la couche 'Présentation'
    '************************************************************************************************************
    Private Function Opport_prod_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Dim TitreMsgBox As String

        '-- Vider le buffer
        If Opport_prod_Saisie_Valider() = False Then

            Return False

        Else

            ' This pushes the value still being edited in the focused control into the row.
            ' Without it, the last edit could be missed by HasChanges and by the save.
            Me.BindingContext.Item(ds_DetailOpportProd.crmd_opport_prod).EndCurrentEdit()

            If _ModeSaisie = eModeSaisie.msCREATION Then
                '-- Demander validation avant enreg
                If p_Confirmer = True Then
                    TitreMsgBox = g_Local.GetText(Asy.IdRes, "_#0198", "Création d'un Produit ou service")
                    If MsgBox(g_Local.GetText(Asy.IdRes, "_#0203", "Voulez-vous enregistrer le nouveau produit ou service ?"), CType((MsgBoxStyle.Question + MsgBoxStyle.YesNo), MsgBoxStyle), TitreMsgBox) = MsgBoxResult.No Then
                        Opport_prod_Data_Annuler()
                        ' A No answer drops the changes but still returns True, so the dialog
                        ' closes. _SaisieEnregistree stays False, which gives a Cancel result.
                        Return True
                    End If
                End If
                '-- Créer 
                Return Opport_prod_Data_Creer()

            Else
                '-- Mode modification : vérifier qu'une modif a été faite
                If DatasetTools.HasChanges(ds_DetailOpportProd) = False Then
                    '-- Aucune donnée n'a été modifiée
                    Return True
                End If

                '-- Eventuellement demander confirmation avant de sauvegarder les modifs
                If p_Confirmer = True Then
                    TitreMsgBox = g_Local.GetText(Asy.IdRes, "_#0204", "Modification d'un produit ou service")
                    If MsgBox(g_Local.GetText(Asy.IdRes, "_#0205", "Voulez-vous enregistrer les modifications apportées à ce produit ou service ?"), CType((MsgBoxStyle.Question + MsgBoxStyle.YesNo), MsgBoxStyle), TitreMsgBox) = MsgBoxResult.No Then
                        '  --= Si NON => on restaure l'instantané
                        Opport_prod_Data_Annuler()
                        ' As in creation, a No answer restores the baseline and lets the dialog
                        ' close without saving.
                        Return True
                    End If
                End If

                '-- Mettre à jour l'opport_prod 
                Return Opport_prod_Data_Modifier()

            End If 'Saisie Modif
        End If 'Validation Ok 

    End Function

    '************************************************************************************************************
    '* Abandonner la saisie 
    '* -> Restaure les val. postées dans les contrôles du formulaire
    '* -> Restaure les données avant le dernier 'Update' des données 
    '************************************************************************************************************
    Private Sub Opport_prod_Saisie_Abandonner()

        '-- Restaurer les val. postées dans les contrôles du formulaire
        Me.BindingContext.Item(ds_DetailOpportProd.crmd_opport_prod).CancelCurrentEdit()

        '-- Restaurer les données avant le dernier 'Update' des données 
        Opport_prod_Data_Annuler()

    End Sub

#End Region

#Region " Formulaire : Modifications des données (Maj) "

    '************************************************************************************************************
    '* Créer un opport_prod 
    '* Compatible en cas d'erreur réseau : pas d'accumulation d'enregistrements non transmis
    '* Afficher les erreurs : à l'aide de la couche 'Présentation'
    '************************************************************************************************************
    Private Function Opport_prod_Data_Creer() As Boolean

        Dim TitreMsgBox As String

        _FormulaireCharge = False

        '-- Créer ce nouvel opport_prod dans la BD
        If _App_OpportProd.Add_Detail_opport_prod(ds_DetailOpportProd) = True Then

            '-- Accepter les modifications de données 
            ds_DetailOpportProd.AcceptChanges()

            '-- Mémoriser l'enregistrement de la saisie
            _SaisieEnregistree = True

            _FormulaireCharge = True

            ' After AcceptChanges the saved values are the new baseline, so a later RejectChanges
            ' cannot undo this save.
            Return True

        Else
            TitreMsgBox = g_Local.GetText(Asy.IdRes, "_#0198", "Création d'un Produit ou service")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _
                   _App_OpportProd.ErrorMsg, MsgBoxStyle.Critical, TitreMsgBox)

            ' On failure the changes are not accepted. The row keeps the user's input, and a retry
            ' sends the same data again.
            _FormulaireCharge = True

            '-- ROLLBACK : IMPOSSIBLE VU LE TYPE D'APPEL A LA COUCHE CLIENT
            Return False

        End If

    End Function

    '************************************************************************************************************
    '* Mettre à jour un opport_prod 
    '* Compatible en cas d'erreur réseau : pas d'accumulation de modifications non transmises en BDD
    '* Afficher les erreurs : à l'aide de la couche 'Présentation'
    '************************************************************************************************************
    Private Function Opport_prod_Data_Modifier() As Boolean

        Dim TitreMsgBox As String

        _FormulaireCharge = False

        '-- Mettre à jour ce nouvel opport_prod dans la BD
        If _App_OpportProd.Update_Detail_opport_prod(ds_DetailOpportProd) Then

            '-- Accepter les modifications de données 
            ds_DetailOpportProd.AcceptChanges()

            '-- Mémoriser l'enregistrement de la saisie
            _SaisieEnregistree = True

            _FormulaireCharge = True

            Return True

        Else
            TitreMsgBox = g_Local.GetText(Asy.IdRes, "_#0204", "Modification d'un produit ou service")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _
                    _App_OpportProd.ErrorMsg, MsgBoxStyle.Critical, TitreMsgBox)

            _FormulaireCharge = True

            '-- ROLLBACK : IMPOSSIBLE VU LE TYPE D'APPEL A LA COUCHE CLIENT
            Return False

        End If

    End Function

    '************************************************************************************************************
    '* Annuler la saisie
    '* Restaurer les données avant le dernier 'Update' des données
    '* Aucun appel à une couche plus basse
    '************************************************************************************************************
    Private Sub Opport_prod_Data_Annuler()
        _FormulaireCharge = False
        ' This returns every row to its last accepted state: the loaded or last saved values in
        ' modification mode. It never touches the database.
        ds_DetailOpportProd.RejectChanges()
        _FormulaireCharge = True
    End Sub

#End Region

#Region " Boutons enfoncés "

    '************************************************************************************************************
    '* Bouton 'OK' enfoncé
    '*
    '************************************************************************************************************
    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Close raises OnClosing, which does the validation and the save. Putting the work there
        ' makes OK, Escape and X share one path.
        _Btn_OK_clic = True
        Me.Close()
    End Sub
    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click

        ' Annuler reuses the Escape flag, so it drops the input the same way.
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

#End Region


End Class
