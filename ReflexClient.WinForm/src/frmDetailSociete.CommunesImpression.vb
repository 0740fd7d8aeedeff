' Part of the company-detail form, covering a pop-up list of communes that helps fill the postal
' code and town fields, and page-by-page printing of whichever screen is current. The loading
' methods fill ds_ListeCommune and remember the criterion they used in _ListeCommune_Departement
' and _ListeCommune_Ville. The search methods then filter dv_ListeCommune, show lis_Commune and
' preselect the nearest row, and choosing a row copies its code and town into Row_DetailSociete
' and the text boxes. For printing, Impression_Init sets orientation and grid captions for
' _EcranCourant. PrintDocument1_PrintPage then runs once per page, and _WinPrint.Paragraph acts as
' a stage counter across calls, together with e.HasMorePages.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports System.Drawing.Printing
Imports ReflexClient.Common.dsSociete0

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region "Declaration des Variables Spécifiques"

#Region "Base de donnée"

    'Objet Applicatif
#End Region

#Region "WinForm"

    'Outils

    'Ecran courant

    'Formulaire Charge

    'Titre mis en cache

    'Impression

    'Localization

#End Region

#End Region

#Region "Controles"
#End Region


#Region "Evenements liés aux Listes des communes"

    ' Interroge la Base de données et charge la liste des communes du dpt
    Private Sub f_Communes_Charger_par_Code_Postal(ByVal p_Tri_par_ville As Boolean)
        Cursor.Current = Cursors.WaitCursor

        ' Records the postal code as the loaded criterion. Setting the town marker to ":" makes
        ' the StartsWith check in f_Communes_Charger_par_ville fail for normal town text, so the
        ' next town lookup reloads.
        _ListeCommune_Departement = txt_Code_postal.Text
        _ListeCommune_Ville = ":"
        _App_Geo.Fill_Liste_Communes_ByCode_Postal(ds_ListeCommune, _ListeCommune_Departement)

        Cursor.Current = Cursors.Default

        ' CStr is needed because IIf returns Object; both branches are constant column names.
        dv_ListeCommune.Sort = CStr(IIf(p_Tri_par_ville, "ville", "code_postal"))

    End Sub

    ' Interroge la Base de données et charge la liste des communes du dpt
    Private Sub f_Communes_Charger_par_ville()

        ' The list is loaded by first letter only, so a loaded "P" list is reused while the user
        ' types "Pa", "Par", "Paris" and no query runs.
        If txt_Ville.Text.StartsWith(_ListeCommune_Ville) Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        ' "00" replaces the department criterion to show the current list was loaded by town
        ' initial, not by postal code.
        _ListeCommune_Departement = "00"
        _ListeCommune_Ville = txt_Ville.Text.Substring(0, 1)
        _App_Geo.Fill_Liste_Communes_ByVille(ds_ListeCommune, _ListeCommune_Ville)

        dv_ListeCommune.Sort = "ville"

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears any town filter left by f_Communes_Chercher_Ville so the approximate postal-code
    ''' search runs over the whole loaded list.
    ''' </summary>
    Private Sub f_Communes_Chercher_Code_Postal()
        Dim IndexApprox As Integer = -1
        dv_ListeCommune.RowFilter = ""
        lis_Commune.Visible = True
        lis_Commune.BringToFront()

        IndexApprox = DataviewTools.Find_Approx(dv_ListeCommune, "code_postal", txt_Code_postal.Text)
        f_Communes_Select(IndexApprox)
    End Sub

    'Cherche une commune dont le nom corespond à la Ville
    Private Sub f_Communes_Chercher_Ville()
        Dim IndexApprox As Integer = -1
        Dim p_Ville As String = ""

        Dim p_Soundex_Ville As String = ""
        Dim Filter_Ville As String = ""

        ' Keeps only the first word, e.g. "SAINT ETIENNE" gives "SAINT". A leading space (index 0)
        ' is not treated as a separator, so the whole text is kept.
        If txt_Ville.Text.IndexOf(" ") > 0 Then
            p_Ville = txt_Ville.Text.Substring(0, txt_Ville.Text.IndexOf(" "))
        Else
            p_Ville = txt_Ville.Text
        End If

        ' Both the soundex of that word, matched anywhere in soundex_ville, and the word itself,
        ' matched at the start of ville, are appended to one filter string. This lets spellings
        ' that sound alike still appear in the list.
        p_Soundex_Ville = _oSoundex.CalcSoundex(p_Ville)
        SqlTools.addLikeMidFilter(Filter_Ville, p_Soundex_Ville, "soundex_ville")
        SqlTools.addLikeStartFilter(Filter_Ville, p_Ville, "ville")
        dv_ListeCommune.RowFilter = Filter_Ville
        lis_Commune.Visible = True
        lis_Commune.BringToFront()

        ' The approximate position is searched with the full typed text, not just the first word
        ' used for filtering.
        IndexApprox = DataviewTools.Find_Approx(dv_ListeCommune, "ville", txt_Ville.Text)
        f_Communes_Select(IndexApprox)

    End Sub

    ''' <summary>
    ''' An index outside the list, such as -1 when nothing was found, leaves the selection
    ''' unchanged. Otherwise the list scrolls so the chosen row sits four rows below the top: index
    ''' 10 gives TopIndex 6, and index 2 is clamped to 0.
    ''' </summary>
    Private Sub f_Communes_Select(ByVal Index As Integer)
        Dim iTopIndex As Integer = 0

        If Index >= 0 AndAlso
            Index < lis_Commune.Items.Count Then
            lis_Commune.SetSelected(Index, True)
            iTopIndex = Index - 4
            lis_Commune.TopIndex = CInt(IIf(iTopIndex > 0, iTopIndex, 0))
        End If
    End Sub

    Private Sub lis_Commune_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lis_Commune.DoubleClick
        f_Communes_Choisir_Ville()

        cbo_Pays.Select()
        cbo_Pays.Focus()

    End Sub

    Private Sub lis_Commune_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lis_Commune.Leave

        ' Focus moving back to either entry box keeps the list open so it can keep being refined;
        ' focus going anywhere else hides it.
        If Me.ActiveControl IsNot txt_Code_postal _
            AndAlso Me.ActiveControl IsNot txt_Ville Then lis_Commune.Visible = False

    End Sub

    Private Sub f_Communes_Choisir_Ville()

        If lis_Commune.SelectedIndex >= 0 Then
            ' Each item value holds the postal code and the town separated by a tab; Trim removes
            ' the padding around each part.
            Dim row() As String = lis_Commune.SelectedValue.Split(ControlChars.Tab)
            Row_DetailSociete.code_postal = row(0).Trim
            Row_DetailSociete.ville = row(1).Trim
            txt_Code_postal.BoxText = Row_DetailSociete.code_postal
            txt_Ville.BoxText = Row_DetailSociete.ville
        End If

        ' The department and region refresh is skipped while the form is still loading. The list
        ' is hidden even when no row was selected.
        If _FormulaireCharge Then Champs_Charger_DepartementRegion(False)
        lis_Commune.Visible = False
    End Sub

#End Region

#Region "Impression"

    ''' <summary>
    ''' Grid screens print landscape with the scale adjustment visible, and each grid's caption
    ''' joins the short form title with its tab title. Every other screen, including GENERAL,
    ''' CREATION and FILIALES, falls to portrait.
    ''' </summary>
    Private Sub Impression_Init()
        Select Case _EcranCourant
            Case eEcran.GROUPES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeSocietesGroupe.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Groupe_Titre.Text
                gri_ListeSocietesGroupe.InitPrint()

            Case eEcran.CONTACTS
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeContact.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Contact_Titre.Text
                gri_ListeContact.InitPrint()

            Case eEcran.ETABLISSEMENTS
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeEtablis.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Etablis_Titre.Text
                gri_ListeEtablis.InitPrint()

            Case eEcran.OPPORTUNITES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                Me.gri_ListeOpport.CaptionText = Me._Formulaire_Titre_Court & " - " & Me.lbl_ts_Opport_Titre.Text
                gri_ListeOpport.InitPrint()

            Case eEcran.RDV
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                Me.gri_ListeRdv.CaptionText = Me._Formulaire_Titre_Court & " - " & Me.lbl_ts_Rdv_Titre.Text
                gri_ListeRdv.InitPrint()

            Case eEcran.TACHES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeTache.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Tache_Titre.Text
                gri_ListeTache.InitPrint()

            Case eEcran.CONCURRENTS
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListeConc.CaptionText = _Formulaire_Titre_Court & " - " & Me.lbl_ts_Concurrent_Titre.Text
                gri_ListeConc.InitPrint()

            Case eEcran.PARTENAIRES
                _WinPrint.AdjustmentVisible = True
                _WinPrint.PageSettings.Landscape = True
                gri_ListePart.CaptionText = _Formulaire_Titre_Court & " - " & Me.lbl_ts_Partenaire_Titre.Text
                gri_ListePart.InitPrint()

            Case Else
                _WinPrint.AdjustmentVisible = False
                _WinPrint.PageSettings.Landscape = False
        End Select
    End Sub

    ''' <summary>
    ''' Each page first resets the page state, scale and margins and prints the footer, then prints
    ''' the current screen. The plain grid cases let _WinPrint compute a scale from the grid and
    ''' have the grid print at that scale. Screens not listed get only the footer.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        _WinPrint.NewPage()
        _WinPrint.Reinitialiser_Echelle_et_Marges(e)
        _WinPrint.Imprimer_bas_page(e, False)

        Select Case _EcranCourant
            Case eEcran.GENERAL, eEcran.CREATION
                Impression_Detail(e)

            Case eEcran.GROUPES
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeSocietesGroupe)
                gri_ListeSocietesGroupe.PrintPage(e, _WinPrint.PrintScale)

            Case eEcran.CONTACTS
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeContact)
                gri_ListeContact.PrintPage(e, _WinPrint.PrintScale)

            Case eEcran.ETABLISSEMENTS
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeEtablis)
                gri_ListeEtablis.PrintPage(e, _WinPrint.PrintScale)

            Case eEcran.FILIALES
                Impression_Filiales(e)

            Case eEcran.OPPORTUNITES
                Impression_ListeOpport(e)

            Case eEcran.RDV
                Impression_ListeRdv(e)

            Case eEcran.TACHES
                Impression_ListeTache(e)

            Case eEcran.CONCURRENTS
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeConc)
                gri_ListeConc.PrintPage(e, _WinPrint.PrintScale)

            Case eEcran.PARTENAIRES
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListePart)
                gri_ListePart.PrintPage(e, _WinPrint.PrintScale)

        End Select

    End Sub

    ''' <summary>
    ''' Printing runs in stages selected by _WinPrint.Paragraph. Stage 0 prints the title, the
    ''' cancelled mark, and the General and Detail tabs. Stage 1 prints the extra tabs in
    ''' _WinMeta.Onglets, two per page. Later stages print the notes. Each tab is made the selected
    ''' tab before its controls are printed, and the user's tab is restored at the end.
    ''' </summary>
    Private Sub Impression_Detail(ByVal e As PrintPageEventArgs)
        Dim pLoc As Point = Nothing
        Dim p_Onglet_Actif As TabPage = ongr_Societe.SelectedTab

        Dim Page_Eclatee As Integer

        ' Static, so the position in _WinMeta.Onglets survives between PrintPage calls; it is
        ' reset to 0 when stage 0 moves on to the tabs.
        Static Index_Slot_Courant As Integer = Nothing
        Dim Onglet_Courant As TabPage

        If _WinPrint.Paragraph = 0 Then

            _WinPrint.Imprimer_Titre(e, Me.Text)

            If Row_DetailSociete.annule Then
                _WinPrint.Imprimer_Annule(e)
            End If

            ongr_Societe.SelectedTab = ong_General

            ' Offsets the tab controls so that txt_Societe lands on the top-left margin, 50 units
            ' lower to clear the title. For example, margin X 100 with txt_Societe.Left 20 gives
            ' an offset of 80.
            pLoc.X = e.MarginBounds.X - txt_Societe.Left
            pLoc.Y = e.MarginBounds.Y - txt_Societe.Top + 50
            _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_General.Controls, pLoc, False)

            ongr_Societe.SelectedTab = ong_Detail

            ' The Detail tab is drawn below the General tab by shifting by the General tab's
            ' bottom edge.
            pLoc.Y += ong_General.Bottom
            _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_Detail.Controls, pLoc, False)

            If _WinMeta.Onglets.Count > 0 Then

                'prepartion de l'impression de la page suivante

                Index_Slot_Courant = 0

                'On passe à la page suivante

                _WinPrint.NextParagraph()
                e.HasMorePages = True
            ElseIf _oUser.Pref_Detail_ImpNotes AndAlso _WinMemo.Count > 0 Then
                _WinMemo.Preparer_impression_Liste(_WinPrint)
                _WinPrint.NextParagraph()
                _WinPrint.NextParagraph()
                e.HasMorePages = True
            End If

        ElseIf _WinPrint.Paragraph = 1 Then

            ' Two tabs share each page, the second drawn Hauteur_Slot * 20 below the top margin; a
            ' Hauteur_Slot of 15 puts it 300 units down.
            For Page_Eclatee = 1 To 2

                If Index_Slot_Courant < _WinMeta.Onglets.Count Then
                    Onglet_Courant = _WinMeta.Onglets(Index_Slot_Courant)

                    ongr_Societe.SelectedTab = Onglet_Courant


                    pLoc.X = e.MarginBounds.X

                    If Page_Eclatee = 1 Then
                        pLoc.Y = e.MarginBounds.Y
                    Else
                        pLoc.Y = e.MarginBounds.Y + _WinMeta.Hauteur_Slot * 20
                    End If

                    '-----------------------------------------
                    _oVSCtlManager.Imprimer_Controles_DataBox(e, Onglet_Courant.Controls, pLoc, True)
                    '-----------------------------------------
                    Index_Slot_Courant += 1
                End If

                ' After the second slot, another page is requested while tabs remain. Otherwise
                ' the job advances once to the notes stage when the preference is on and notes
                ' exist, or else ends.
                If Page_Eclatee = 2 Then
                    If Index_Slot_Courant < _WinMeta.Onglets.Count Then
                        e.HasMorePages = True
                    ElseIf _oUser.Pref_Detail_ImpNotes AndAlso _WinMemo.Count > 0 Then
                        _WinMemo.Preparer_impression_Liste(_WinPrint)
                        _WinPrint.NextParagraph()
                        e.HasMorePages = True
                    End If
                End If

            Next

        Else


            ' Stages 2 and above print the notes text that Preparer_impression_Liste set up.
            _WinPrint.Imprimer_Texte(e)

        End If

        ongr_Societe.SelectedTab = p_Onglet_Actif
    End Sub

    Private Sub Impression_Filiales(ByVal e As PrintPageEventArgs)


        ' Localized title, with the company name substituted for %1.
        _WinPrint.Imprimer_Titre(e, _oLocal.GetText(Asy.IdRes, "_#0113", "Diagramme des relations de %1", New String() {Me.Row_DetailSociete.lib_societe}))

        ' The container saves the graphics state so the margin translation applies only to the
        ' diagram; EndContainer restores it. The diagram is always a single page.
        Dim gc As Drawing2D.GraphicsContainer = e.Graphics.BeginContainer() ' save graphics state  
        ' translate transform so that drawing occurs with offset as margins.  
        e.Graphics.TranslateTransform(e.MarginBounds.X, e.MarginBounds.Y + 50)

        'Avec l'offset des Marges
        dia_Filiale.Print(e.Graphics)

        e.Graphics.EndContainer(gc) ' restore graphics state  


    End Sub

    Private Sub Impression_ListeOpport(ByVal e As PrintPageEventArgs)
        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeOpport)
            gri_ListeOpport.PrintPage(e, _WinPrint.PrintScale)
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                _WinPrint.Y = gri_ListeOpport.CurrentYPrint + 24
            End If
        End If
        If _WinPrint.Paragraph = 1 Then
            'Affichage de la ligne de statut
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9)
        End If
    End Sub

    ''' <summary>
    ''' Same two-stage pattern as Impression_ListeOpport, applied to the appointment grid.
    ''' </summary>
    Private Sub Impression_ListeRdv(ByVal e As PrintPageEventArgs)

        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeRdv)
            gri_ListeRdv.PrintPage(e, _WinPrint.PrintScale)
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                _WinPrint.Y = gri_ListeRdv.CurrentYPrint + 24
            End If
        End If
        If _WinPrint.Paragraph = 1 Then
            'Affichage de la ligne de statut
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9)
        End If
    End Sub

    ''' <summary>
    ''' Same two-stage pattern as Impression_ListeOpport, applied to the task grid.
    ''' </summary>
    Private Sub Impression_ListeTache(ByVal e As PrintPageEventArgs)
        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeTache)
            gri_ListeTache.PrintPage(e, _WinPrint.PrintScale)
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                _WinPrint.Y = gri_ListeTache.CurrentYPrint + 24
            End If
        End If
        If _WinPrint.Paragraph = 1 Then
            'Affichage de la ligne de statut
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9)
        End If
    End Sub


#End Region

End Class
