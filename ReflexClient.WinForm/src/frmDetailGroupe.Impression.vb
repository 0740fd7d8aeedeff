' Prints the action list grid over as many pages as it needs, then the status bar message below
' it, using _WinPrint's paragraph counter to track which step a page call is on.
Imports ReflexClient.WinForm.DataGridExtensions

Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

    Private Structure sEtatCheckBoxesAction
        Public Etat0_Checked As Boolean
        Public Etat1_Checked As Boolean
        Public Etat2_Checked As Boolean
        Public Etat3_Checked As Boolean
        Public Famille1_Checked As Boolean
        Public Famille2_Checked As Boolean
        Public Famille3_Checked As Boolean
        Public Famille4_Checked As Boolean
        Public Famille5_Checked As Boolean
        Public Famille6_Checked As Boolean
        Public Retard_Checked As Boolean
    End Structure

    Private Sub Impression_ListeAction(e As Drawing.Printing.PrintPageEventArgs)

        If _WinPrint.Paragraph = 0 Then

            _WinPrint.Ajuster_Echelle_Impression(e, gri_ListeAction)

            ' The grid is drawn at the scale just computed for this page.
            gri_ListeAction.PrintPage(e, _WinPrint.PrintScale)

            ' The grid leaves HasMorePages set while rows remain, so the status line waits for its
            ' last page and starts 24 units below it.
            If Not e.HasMorePages Then

                _WinPrint.NextParagraph()
                _WinPrint.Y = gri_ListeAction.CurrentYPrint + 24

            End If

        End If

        ' Not an Else, so once the paragraph has advanced, the status line prints in the same page
        ' call as the grid's end.
        If _WinPrint.Paragraph = 1 Then
            With _WinPrint
                .Imprimer_Ligne(e, Me.bar_Statut_PanelMsg.Text, 9.0!)
            End With
        End If

    End Sub

    Private Sub frm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

        End Select

    End Sub

End Class
