Imports CalreVo.Kernel

''' <summary>
''' Call Formulaire_Configurer before showing the form, after setting PageSettings and
''' PrintAdjustment.
''' </summary>
Public Class frmDialogImprimer

    'Les réglage de la page.
    Public Property PageSettings As Printing.PageSettings = New System.Drawing.Printing.PageSettings

    'Réglage de l'ajustement
    Public Property PrintAdjustment As ePrintAdjustment = ePrintAdjustment.ajuste_largeur

    Private _PrintDocument As Printing.PrintDocument

    'Indicateur de sortie du dialogue
    Private _Btn_OK_clic As Boolean = False

    'A la sortie de la boité de dialogue, on met un résultat pour savoir si on a cliqué sur Annuler (DialogResult.Abort) ou OK  (DialogResult.OK)
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Every close that did not come through OK, including Annuler and the window's close box,
        ' ends with Abort rather than the button's Cancel, so callers must test for OK.
        If _Btn_OK_clic Then
            'C'est le btn OK qui a été cliqué
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            'C'était le btn Annuler qui a été cliqué
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If

    End Sub


    ''' <summary>
    ''' Configure le formulaire et positionne les DD
    ''' </summary>
    ''' <param name="p_PrintDocument">RDT à imprimer (on envoie un RDT vide si l'on appel depuis l'aperçu avant impréssion) </param>
    Public Sub Formulaire_Configurer(ByRef p_PrintDocument As System.Drawing.Printing.PrintDocument)

        'On mémorise le RDT
        _PrintDocument = p_PrintDocument

        'On localise le formulaire
        Formulaire_Localiser()

        'Positionne les valeurs par défaut
        rad_Paysage.Checked = _PageSettings.Landscape
        ' Portrait is always the opposite of Paysage, so exactly one orientation is checked.
        rad_Portrait.Checked = Not (rad_Paysage.Checked)

        If _PrintAdjustment = ePrintAdjustment.ajuste_page Then
            rad_AjusterPage.Checked = True
        ElseIf _PrintAdjustment = ePrintAdjustment.ajuste_largeur Then
            rad_AjusterLargeur.Checked = True
        Else
            ' Any value other than page or width shows as no adjustment.
            rad_AjusterAucun.Checked = True
        End If

    End Sub

    Private Sub Formulaire_Localiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0440", "Imprimer")    'Imprimer
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
        btn_Options.Text = g_Local.GetText(Asy.IdRes, "_#0928", "Options") + "..."    'Options (menu déroulant)

        grp_Orientation.Text = g_Local.GetText(Asy.IdRes, "_#0929", "Orientation")    'Orientation
        grp_Ajustement.Text = g_Local.GetText(Asy.IdRes, "_#0930", "Ajustement")    'Ajustement

        rad_Paysage.Text = g_Local.GetText(Asy.IdRes, "_#0931", "Paysage")    'Paysage
        rad_Portrait.Text = g_Local.GetText(Asy.IdRes, "_#0932", "Portrait")    'Portrait
        rad_AjusterAucun.Text = g_Local.GetText(Asy.IdRes, "_#0933", "Ne pas ajuster")    'Ne pas ajuster
        rad_AjusterLargeur.Text = g_Local.GetText(Asy.IdRes, "_#0934", "Ajuster à la largeur de la page")    'Ajuster à la largeur de la page
        rad_AjusterPage.Text = g_Local.GetText(Asy.IdRes, "_#0935", "Ajuster sur une page unique")    'Ajuster sur une page unique
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        'Mémoire le réglage de la page
        _PageSettings.Landscape = rad_Paysage.Checked

        ' PageSettings and PrintAdjustment are written only here, so cancelling leaves the
        ' caller's values as they were.
        If rad_AjusterPage.Checked Then
            _PrintAdjustment = ePrintAdjustment.ajuste_page
        ElseIf rad_AjusterLargeur.Checked Then
            _PrintAdjustment = ePrintAdjustment.ajuste_largeur
        Else
            _PrintAdjustment = ePrintAdjustment.aucun
        End If

        ' Set before Close because OnClosing reads this flag to choose the result.
        _Btn_OK_clic = True

        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.Close()
    End Sub

    Private Sub btn_Options_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Options.Click
        Dim dialog As New System.Windows.Forms.PrintDialog

        ' The printer options act on the document given to Formulaire_Configurer; the dialog's own
        ' result is not used.
        dialog.Document = _PrintDocument
        Try
            dialog.ShowDialog()
        Catch ex As Exception
            ' A failure is only reported, and the print dialog stays open.
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
            dialog.Dispose()
            Exit Sub
        End Try
        dialog.Dispose()

        dialog = Nothing
    End Sub

End Class
