Imports ReflexClient.Common
Imports ReflexClient.WinForm

Partial Public Class frmExemple

    ''' <summary>
    ''' One pair of datasets per window; every detail form opened from here gets the same two
    ''' instances, so the company and contact lists they fill are shared between those forms.
    ''' </summary>
    Private ds_ListeSociete As New dsSociete1
    Private ds_ListeContact As New dsContact1

    Private Sub Ajouter_Ecrans_CRM()
        ' Both the cube and the list are opened with -1 as document id, which Ouvrir_Cube and
        ' Ouvrir_Liste only copy into the new form's context before configuring it.
        Ajouter_Bouton("Cube des devis", Sub() Ouvrir_Cube(eTypeCube.cubeDevis, -1))
        Ajouter_Bouton("Liste des devis", Sub() Ouvrir_Liste(eTypeCube.cubeDevis, -1))
        Ajouter_Bouton("Nouvelle société", AddressOf Nouvelle_Societe)
        Ajouter_Bouton("Nouveau contact", AddressOf Nouveau_Contact)
        Ajouter_Bouton("Nouvelle opportunité", AddressOf Nouvelle_Opport)
        Ajouter_Bouton("Nouveau groupe", AddressOf Nouveau_Groupe)
    End Sub

    ' viewListeModelesCube.Ouvrir_Document, cube view
    Private Sub Ouvrir_Cube(ByVal p_TypeCube As eTypeCube, ByVal p_Id_xmldoc As Integer)
        ' The context is set on the new form before Formulaire_Configurer is called; when
        ' configuration returns False the form is closed and Formulaire_Afficher is skipped, so no
        ' unconfigured cube window is shown.
        Dim oCube As New frmCube()
        oCube._Contexte_TypeCube = p_TypeCube
        oCube._Contexte_Id_xmldoc = p_Id_xmldoc
        If Not oCube.Formulaire_Configurer(_oBag, _oUser, _oBaseCliente) Then
            oCube.Close()
            Return
        End If
        oCube.Formulaire_Afficher(False)
    End Sub

    ' viewListeModelesCube.Ouvrir_Document, list view
    Private Sub Ouvrir_Liste(ByVal p_TypeCube As eTypeCube, ByVal p_Id_xmldoc As Integer)
        Dim oForm As New frmListe()
        oForm.Contexte_TableListe = eSchemaTable.Aucun ' 003 passes eSchemaTable._ (the same value, a name VB cannot write)
        oForm.Contexte_TypeCube = p_TypeCube
        oForm.Contexte_Id_xmldoc = p_Id_xmldoc
        If Not oForm.Formulaire_Configurer(_oBag, _oUser, _oBaseCliente) Then
            oForm.Close()
            Return
        End If
        oForm.Formulaire_Afficher()
    End Sub

    ' MainViewModel.Societe_Ouvrir_Detail, new company
    Private Sub Nouvelle_Societe()
        ' A form is built and initialised only while DefInstance is Nothing; every following line
        ' goes through DefInstance, so a later click reuses the same form instead of opening a
        ' second one.
        If frmDetailSociete.DefInstance Is Nothing Then
            Call New frmDetailSociete().Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        frmDetailSociete.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailSociete.DefInstance.ds_ListeContact = ds_ListeContact
        ' Because the form can be reused, navigation and the forced company group are reset to 0
        ' on every click, so a new company never starts from the previous opening's state.
        frmDetailSociete.DefInstance._oNavigation.Reset(0)
        frmDetailSociete.DefInstance._Id_Groupe_Force = 0
        ' On failure the method returns without showing the form, but the instance stays in
        ' DefInstance and is reused by the next click, unlike Ouvrir_Cube, which closes its form.
        If Not frmDetailSociete.DefInstance.Formulaire_Configurer(eModeSaisie.const_creation, eSchemaTypeRelation.COL_18, False) Then Return
        Montrer(frmDetailSociete.DefInstance)
    End Sub

    ' MainViewModel.Contact_Ouvrir_Detail, new contact
    Private Sub Nouveau_Contact()
        ' Same reuse through DefInstance as Nouvelle_Societe; the contact form also receives the
        ' shared datasets and a reset navigation.
        If frmDetailContact.DefInstance Is Nothing Then
            Call New frmDetailContact().Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        frmDetailContact.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailContact.DefInstance.ds_ListeContact = ds_ListeContact
        frmDetailContact.DefInstance._oNavigation.Reset(0)
        frmDetailContact.DefInstance._Id_Societe_Forcee = 0
        If Not frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.const_creation, False) Then Return
        Montrer(frmDetailContact.DefInstance)
    End Sub

    ' MainViewModel.Opport_Ouvrir_Detail, new opportunity
    Private Sub Nouvelle_Opport()
        ' An opportunity has three forced ids (company, contact, site), all reset to 0 so that
        ' nothing from an earlier opening is carried over into the new record.
        If frmDetailOpport.DefInstance Is Nothing Then
            Call New frmDetailOpport().Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        frmDetailOpport.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailOpport.DefInstance.ds_ListeContact = ds_ListeContact
        frmDetailOpport.DefInstance._oNavigation.Reset(0)
        frmDetailOpport.DefInstance._Id_Societe_Forcee = 0
        frmDetailOpport.DefInstance._Id_Contact_Force = 0
        frmDetailOpport.DefInstance._Id_Etablis_Force = 0
        If Not frmDetailOpport.DefInstance.Formulaire_Configurer(eModeSaisie.Nouvel_Enrg) Then Return
        Montrer(frmDetailOpport.DefInstance)
    End Sub

    ' MainViewModel.Groupe_Ouvrir_Detail, new group
    Private Sub Nouveau_Groupe()
        ' The group form resets only its navigation; it has no forced id to clear before
        ' configuration.
        If frmDetailGroupe.DefInstance Is Nothing Then
            Call New frmDetailGroupe().Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If
        frmDetailGroupe.DefInstance.ds_ListeSociete = ds_ListeSociete
        frmDetailGroupe.DefInstance.ds_ListeContact = ds_ListeContact
        frmDetailGroupe.DefInstance._oNavigation.Reset(0)
        If Not frmDetailGroupe.DefInstance.Formulaire_Configurer(eModeSaisie.Nouvel_Enrg) Then Return
        Montrer(frmDetailGroupe.DefInstance)
    End Sub

    ' MainViewModel.*_show_formulaire_detail
    Private Shared Sub Montrer(ByVal p_Form As Form)
        ' A minimised form is restored through WindowState instead of Show; any other form gets
        ' Show, which does nothing to a form already visible, and BringToFront then raises it in
        ' both cases.
        If p_Form.WindowState = FormWindowState.Minimized Then
            p_Form.WindowState = FormWindowState.Normal
        Else
            p_Form.Show()
        End If
        p_Form.BringToFront()
    End Sub

End Class
