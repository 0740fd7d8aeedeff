Imports ReflexClient.Common

Partial Public Class frmDetailContact
    Inherits System.Windows.Forms.Form

    ' enregistrement

#Region "Impression"

    '///////////////////////////////////////
    '  Propertes globales de ce formulaire
    '///////////////////////////////////////

    '///////////////////////////////////////////////////////////////////////////////////////
    '           Initialisation de l'impression si page detail de contact
    '///////////////////////////////////////////////////////////////////////////////////////
    '
    Private Sub Impression_Init()
        'Ce Formulaire impressions differentes  comme tous les liens avec l'exterieur ( client,....)

        Select Case _EcranCourant

            Case 12 'Impression de la liste des opportunites
                'Params Generaux
                _WinPrint.AdjustmentVisible = True  'la liste est ajustable
                _WinPrint.PageSettings.Landscape = True

                'Titre de la liste
                gri_ListeOpport.CaptionText = _Formulaire_Titre_Court & " - " & lbl_ts_Opport_Titre.Text

                'Preparation de l'impression de la liste des opportunites
                gri_ListeOpport.InitPrint()


            ' Every screen other than the list prints in portrait with a fixed scale.
            Case Else ' page considerée par defaut comme normale, la page detail de contact
                _WinPrint.AdjustmentVisible = False
                _WinPrint.PageSettings.Landscape = False

        End Select

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        _WinPrint.NewPage()  'toujours effectuer

        'Programme general
        _WinPrint.Reinitialiser_Echelle_et_Marges(e)
        _WinPrint.Imprimer_bas_page(e, False)

        Select Case _EcranCourant

            Case 12
                Impression_ListeOpport(e)

            ' Only screens 2 and 14 print the card. Any other value besides 12 prints just the
            ' page footer.
            Case 2, 14
                Impression_Detail(e)

        End Select

    End Sub

    '///////////////////////////////////////////////////////////////////////////////////////
    '           Impression de la page detail de contact
    '///////////////////////////////////////////////////////////////////////////////////////

    Private Sub Impression_Detail(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim Pos As New Point
        Pos = New Point

        'activ gestion onglet
        Dim n_active_previous As TabPage = Me.ongr_Contact.SelectedTab

        '///////////////////////////////////////////////////////////////////////////////////////
        'Impression Detail 
        '///////////////////////////////////////////////////////////////////////////////////////
        'Declarations
        Static i_Onglet As Integer = 0 ' l'onglet apres l'avoir imprimé, doit être incrémenté
        Dim Onglet As TabPage

        'Paragraphes >0
        If _WinPrint.Paragraph = 0 Then
            'Titre
            _WinPrint.Imprimer_Titre(e, Me.Text)

            'Annule
            If Me.row_DetailContact.annule Then _WinPrint.Imprimer_Annule(e)

            'Edition detail du contact
            '--------------------------------------------------------
            Me.ongr_Contact.SelectedTab = Me.ong_General
            ' Shift the General tab's controls so txt_Nom lands on the left margin, 50 units below
            ' the top margin. For example, a margin X of 100 and txt_Nom.Left of 20 give an offset
            ' of 80 for every control.
            Pos.X = e.MarginBounds.X - txt_Nom.Left
            Pos.Y = e.MarginBounds.Y - txt_Nom.Top + (1 * 50)
            _oVSCtlManager.Imprimer_Controles_DataBox(e, Me.ong_General.Controls, Pos, False)

            'Edition metas
            '--------------------------------------------------------
            If _WinMeta.Onglets.Count > 0 Then
                ' The tab counter is Static and survives between pages and between print jobs, so
                ' it must be reset here on every new detail print, or a second print would start
                ' past the last tab and print none.
                i_Onglet = 0

                'Saut paragraphe suivant
                _WinPrint.NextParagraph()
                'Saut page si onglets à imprimer
                e.HasMorePages = True
            ElseIf _oUser.Pref_Detail_ImpNotes AndAlso _WinMemo.Count > 0 Then
                'Edition des notes
                '--------------------------------------------------------
                _WinMemo.Preparer_impression_Liste(_WinPrint)

                'Paragraphes
                _WinPrint.NextParagraph()
                ' With no extra tabs, advance twice to skip paragraph 1 and go straight to
                ' paragraph 2, where the notes are printed.
                _WinPrint.NextParagraph()
                'Saut page si notes à imprimer
                e.HasMorePages = True
            End If

        ElseIf _WinPrint.Paragraph = 1 Then
            Dim Slot As Integer

            ' Two tabs share one page. If the count is odd, the last page has only the first slot
            ' filled, but the end-of-page check in slot 2 still runs.
            For Slot = 1 To 2    '2 colones par page 
                'metas
                '--------------------------------------------------------
                If i_Onglet < _WinMeta.Onglets.Count Then
                    Onglet = _WinMeta.Onglets(i_Onglet)
                    Me.ongr_Contact.SelectedTab = Onglet
                    '-----------------------
                    'Metas dans la deuxieme position : slot #2
                    '-----------------------
                    If Slot = 1 Then
                        Pos.X = e.MarginBounds.X
                        'Hauteur 
                        Pos.Y = e.MarginBounds.Y
                    Else
                        Pos.X = e.MarginBounds.X
                        ' The second tab is drawn below the first, at Hauteur_Slot * 20 from the
                        ' top margin. For example, Hauteur_Slot 25 puts it 500 units down.
                        Pos.Y = e.MarginBounds.Y + (_WinMeta.Hauteur_Slot * 20)
                    End If

                    _oVSCtlManager.Imprimer_Controles_DataBox(e, Onglet.Controls, Pos, True)
                    ' Advance only after a tab is printed, so a slot left empty does not skip a
                    ' tab.
                    i_Onglet = i_Onglet + 1

                End If 'i_Onglet
                '-----------------------------------------------------------
                If Slot = 2 Then
                    If i_Onglet < _WinMeta.Onglets.Count Then
                        e.HasMorePages = True
                    ElseIf _oUser.Pref_Detail_ImpNotes AndAlso _WinMemo.Count > 0 Then
                        _WinMemo.Preparer_impression_Liste(_WinPrint)

                        _WinPrint.NextParagraph()

                        e.HasMorePages = True
                    End If
                End If
            Next
        Else
            'Edition metas requete trop longue
            '-------------------------------------
            _WinPrint.Imprimer_Texte(e)
        End If

        'Activ gestion onglet
        Me.ongr_Contact.SelectedTab = n_active_previous

    End Sub

    '///////////////////////////////////////////////////////////////////////////////////////
    '           Impression de la liste d'OPPORTUNITES
    '///////////////////////////////////////////////////////////////////////////////////////
    ' 
    Private Sub Impression_ListeOpport(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        'Paragraphes
        If _WinPrint.Paragraph = 0 Then
            'Ajustage des colonnes
            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeOpport)

            '---------------------------------------------------------------------------------------------------
            ' Imprimer la grille complete
            '     Nota : Lors d'une requete faites "Afficher_Grille" sinon impression de la grille non complete
            '---------------------------------------------------------------------------------------------------
            gri_ListeOpport.PrintPage(e, _WinPrint.PrintScale)

            'Saut de page si grille non terminee
            If Not e.HasMorePages Then
                _WinPrint.NextParagraph()
                ' The status line is placed 24 units below where the grid stopped, on the same
                ' page.
                _WinPrint.Y = gri_ListeOpport.CurrentYPrint + 24
            End If
        End If

        ' This is a separate If, not ElseIf, so the status line prints on the grid's last page
        ' right after the paragraph advance.
        If _WinPrint.Paragraph = 1 Then
            'Statut Liste
            '--------------------------------------------------------
            _WinPrint.Imprimer_Ligne(e, bar_Statut_PanelMsg.Text, 9.0!)
        End If

    End Sub

#End Region


End Class
