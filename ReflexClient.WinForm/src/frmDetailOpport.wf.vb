' Prints the opportunity form: each printed page gets a new page, reset scale and margins and a
' footer, then the current screen decides whether a list grid is printed scaled to the page or the
' detail layout is printed. The detail layout runs as a multi-page sequence whose phase is held in
' _WinPrint.Paragraph: the main page first, then the metadata tabs two per page, then the notes.
' Each phase sets e.HasMorePages to ask for another PrintPage call, and the static IndexPage
' carries the next tab across those calls.
Option Strict Off
Option Explicit On

Imports ReflexClient.Common
Imports ReflexCube


Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form

#Region "Ajout du 29/04/2015"
    'Destinée à capturer PrintPage pour imprimer le libellé de l'opportunité en haut de feuille
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' These three steps run before the screen-specific content, so every page of every screen
        ' gets the reset and the footer.
        _WinPrint.NewPage()
        _WinPrint.Reinitialiser_Echelle_et_Marges(e)
        _WinPrint.Imprimer_bas_page(e, False)

        Select Case _EcranCourant
            Case eEcran.PRT_OPPORTUNITES_PART_liste
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeOpportPart)
                gri_ListeOpportPart.PrintPage(e, _WinPrint.PrintScale)

            Case eEcran.PRT_OPPORTUNITES_CONC_liste
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeOpportConc)
                gri_ListeOpportConc.PrintPage(e, _WinPrint.PrintScale)

            Case eEcran.PRT_OPPORTUNITES_CONTACTS_liste
                _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeContact)
                gri_ListeContact.PrintPage(e, _WinPrint.PrintScale)

            ' The entry and detail screens share the same multi-page detail layout.
            Case eEcran.PRT_OPPORTUNITES_saisie, eEcran.PRT_OPPORTUNITES_DETAIL_saisie
                Impression_Detail(e)
        End Select

    End Sub
#End Region

    Private Sub Impression_Detail(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Curseur As Point = Nothing
        Dim oldTab As TabPage = ongr_Opport.SelectedTab
        ' Static so the next metadata tab index survives between PrintPage calls and paragraph 1
        ' resumes where the previous page stopped.
        Static IndexPage As Integer = 0

        Dim Libelle As String
        Dim ItemTab As TabPage

        ' Returns before any tab is switched, so there is nothing to restore.
        If _ModeSaisie = eModeSaisie.Saisie_suppression Then Exit Sub

        If _WinPrint.Paragraph = 0 Then
            _WinPrint.Imprimer_Titre(e, Me.Text)

            If row_DetailOpport.annule Then
                _WinPrint.Imprimer_Annule(e)
            End If

            ongr_Opport.SuspendLayout()

            ongr_Opport.SelectedTab = ong_General

            ' This offset puts txt_Objet on the left margin. For example, with margin X 100 and
            ' txt_Objet.Left 20, a control with Left 20 prints at 100.
            Curseur.X = e.MarginBounds.X - txt_Objet.Left
            Curseur.Y = e.MarginBounds.Y - txt_Objet.Top + 50

            ' Hidden while the tab's controls print, because its value is printed separately as a
            ' labelled line at Y 430.
            txt_Etape_courante.Visible = False
            _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_General.Controls, Curseur, False)
            txt_Etape_courante.Visible = True

            gri_ListeOpportProd.PrintFrame(e, New Point(Curseur.X, 300), 5)

            Libelle = txt_Etape_courante.LabelText + " " + txt_Etape_courante.Text + vbCrLf
            _WinPrint.Y = 430
            _WinPrint.Imprimer_Ligne(e, Libelle, 11)

            gri_ListeOpportEtape.PrintFrame(e, New Point(Curseur.X, 460), 15)

            'Imprimer le détail
            ongr_Opport.SelectedTab = ong_Detail
            Curseur.Y = 740

            _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_Detail.Controls, Curseur, False)

            'Imprimer les métadonnées
            If _WinMeta.Onglets.Count > 0 Then
                ' The tab index restarts only here, when a print job begins with metadata tabs.
                IndexPage = 0
                _WinPrint.NextParagraph()
                e.HasMorePages = True
            ElseIf g_WinUser.Pref_Detail_ImpNotes Then   'Le paragraphe suivant si Notes
                If _WinMemo.Count > 0 Then
                    _WinMemo.Preparer_impression_Liste(_WinPrint)
                    _WinPrint.NextParagraph()
                    e.HasMorePages = True
                End If
            End If

        ElseIf _WinPrint.Paragraph = 1 Then
            ' Two tabs fit per page. With 5 tabs, pages 2 to 4 print tabs 0 and 1, then 2 and 3,
            ' then tab 4, and only then can the notes follow.
            For intPage As Integer = 1 To 2
                'Imprimer les onglets
                If IndexPage < _WinMeta.Onglets.Count Then
                    ItemTab = _WinMeta.Onglets.Item(IndexPage)
                    ongr_Opport.SelectedTab = ItemTab
                    Curseur.X = e.MarginBounds.X
                    If intPage = 1 Then
                        Curseur.Y = e.MarginBounds.Y
                    Else
                        ' The second tab starts Hauteur_Slot × 20 below the top margin, under the
                        ' first.
                        Curseur.Y = e.MarginBounds.Y + _WinMeta.Hauteur_Slot * 20
                    End If
                    _oVSCtlManager.Imprimer_Controles_DataBox(e, ItemTab.Controls, Curseur, True)
                    IndexPage = IndexPage + 1
                End If

                ' Once both slots are done, any remaining tabs keep paragraph 1 for another page;
                ' otherwise control passes to the notes.
                If intPage = 2 Then
                    If IndexPage < _WinMeta.Onglets.Count Then
                        e.HasMorePages = True
                    ElseIf g_WinUser.Pref_Detail_ImpNotes Then   'Le paragraphe suivant si Notes
                        If _WinMemo.Count > 0 Then
                            _WinMemo.Preparer_impression_Liste(_WinPrint)
                            _WinPrint.NextParagraph()
                            e.HasMorePages = True
                        End If
                    End If
                End If
            Next intPage
        Else
            ' Paragraph 2 onward prints the notes text prepared by Preparer_impression_Liste.
            _WinPrint.Imprimer_Texte(e)
        End If

        ongr_Opport.ResumeLayout()
        ' Restores the user's tab after every phase, because each phase may switch tabs to print
        ' their controls.
        ongr_Opport.SelectedTab = oldTab
    End Sub

End Class
