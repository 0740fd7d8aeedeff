Imports System.Drawing.Printing

''' <summary>
''' Ajustement d'une impression à la page. Width et Page sont d'autres noms de
''' ajuste_largeur et ajuste_page.
''' </summary>
Public Enum ePrintAdjustment
    aucun = 0
    ajuste_largeur = 1
    ajuste_page = 2
    ''' <summary>Réglage propre à l'impression des tableaux de cube, transmis au cube.</summary>
    Paysage_Portrait = 3
    ''' <summary>
    ''' The aliases share values with ajuste_largeur and ajuste_page, so comparisons and the lookup
    ''' in s_Ajustements treat both names alike.
    ''' </summary>
    Width = ajuste_largeur
    Page = ajuste_page
End Enum

''' <summary>
''' Aperçu avant impression d'un PrintDocument, avec mise en page, choix de l'ajustement,
''' zoom, navigation dans les pages et impression.
''' Avant chaque calcul des pages, OnReBuild demande à l'appelant de reprendre son document
''' au début ; après le calcul, GetPageCount lui demande le nombre de pages produites.
''' </summary>
Public Class frmPrintPreview
    Inherits Form

    ''' <summary>
    ''' Raised before every page computation, whether for preview or printing; handlers must reset
    ''' their document to its first page.
    ''' </summary>
    Public Event OnReBuild()
    ''' <summary>
    ''' The handler writes the count into the ByRef argument; a count below 1, or no handler at all,
    ''' is taken as 1.
    ''' </summary>
    Public Event GetPageCount(ByRef PageCount As Integer)

    ''' <summary>Le choix de l'ajustement est proposé (à fixer avant Formulaire_Configurer).</summary>
    Public Property AdjustmentVisible As Boolean
    ''' <summary>
    ''' A value missing from s_Ajustements, such as Paysage_Portrait, makes Array.IndexOf return -1
    ''' in Formulaire_Configurer, and the combo then shows no selection.
    ''' </summary>
    Public Property PrintAdjustment As ePrintAdjustment = ePrintAdjustment.ajuste_largeur

    Private _Document As PrintDocument
    ''' <summary>
    ''' Stays at 1 until the first EndPrint reports the real count.
    ''' </summary>
    Private _NbPages As Integer = 1

    Private ReadOnly ppc_Apercu As New PrintPreviewControl With {.Dock = DockStyle.Fill, .AutoZoom = True}
    Private ReadOnly tsb_Outils As New ToolStrip With {.Dock = DockStyle.Top}
    Private ReadOnly cbo_Ajustement As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .AutoSize = False, .Width = 220}
    Private ReadOnly cbo_Zoom As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .AutoSize = False, .Width = 80}
    Private ReadOnly lbl_Page As New ToolStripLabel

    ''' <summary>
    ''' Same order as the items of cbo_Ajustement, so a selected index maps straight to its setting.
    ''' </summary>
    Private Shared ReadOnly s_Ajustements() As ePrintAdjustment = {ePrintAdjustment.aucun, ePrintAdjustment.ajuste_largeur, ePrintAdjustment.ajuste_page}
    ''' <summary>
    ''' Parallel to the zoom items; entry 0 stands for "Auto" and is never applied as a zoom factor.
    ''' </summary>
    Private Shared ReadOnly s_Zooms() As Double = {0, 0.5, 0.75, 1, 1.5, 2}

    Public Sub New()
        Text = "Aperçu avant impression"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(900, 700)
        ShowInTaskbar = False

        cbo_Ajustement.Items.AddRange({"Ne pas ajuster", "Ajuster à la largeur de la page", "Ajuster sur une page unique"})
        cbo_Zoom.Items.AddRange({"Auto", "50 %", "75 %", "100 %", "150 %", "200 %"})
        cbo_Zoom.SelectedIndex = 0

        tsb_Outils.Items.Add("Imprimer...", Nothing, AddressOf f_Imprimer)
        tsb_Outils.Items.Add("Mise en page...", Nothing, AddressOf f_Mise_En_Page)
        tsb_Outils.Items.Add(cbo_Ajustement)
        tsb_Outils.Items.Add(New ToolStripSeparator)
        tsb_Outils.Items.Add(cbo_Zoom)
        tsb_Outils.Items.Add(New ToolStripSeparator)
        tsb_Outils.Items.Add("<<", Nothing, Sub() f_Aller_Page(0))
        tsb_Outils.Items.Add("<", Nothing, Sub() f_Aller_Page(ppc_Apercu.StartPage - 1))
        tsb_Outils.Items.Add(lbl_Page)
        tsb_Outils.Items.Add(">", Nothing, Sub() f_Aller_Page(ppc_Apercu.StartPage + 1))
        tsb_Outils.Items.Add(">>", Nothing, Sub() f_Aller_Page(_NbPages - 1))
        tsb_Outils.Items.Add(New ToolStripSeparator)
        tsb_Outils.Items.Add("Fermer", Nothing, Sub() Close())

        AddHandler cbo_Ajustement.SelectedIndexChanged, AddressOf f_Ajustement_Change
        AddHandler cbo_Zoom.SelectedIndexChanged, AddressOf f_Zoom_Change

        Controls.Add(ppc_Apercu)
        Controls.Add(tsb_Outils)
    End Sub

    ''' <summary>Prépare l'aperçu de p_Document.</summary>
    Public Sub Formulaire_Configurer(ByVal p_Document As PrintDocument)
        ' Unhooks the previous document so its EndPrint can no longer overwrite the page count of
        ' the new one.
        If _Document IsNot Nothing Then RemoveHandler _Document.EndPrint, AddressOf f_Document_EndPrint
        _Document = p_Document
        AddHandler _Document.EndPrint, AddressOf f_Document_EndPrint

        cbo_Ajustement.Visible = AdjustmentVisible
        ' The handler is detached while the index is set in code, so the preset selection does not
        ' run f_Reconstruire and raise OnReBuild a second time.
        RemoveHandler cbo_Ajustement.SelectedIndexChanged, AddressOf f_Ajustement_Change
        cbo_Ajustement.SelectedIndex = Array.IndexOf(s_Ajustements, PrintAdjustment)
        AddHandler cbo_Ajustement.SelectedIndexChanged, AddressOf f_Ajustement_Change

        ' Raised before the document is handed to the preview, so the caller's document starts
        ' from its first page when the pages are first computed.
        RaiseEvent OnReBuild()
        ppc_Apercu.Document = _Document
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If _Document IsNot Nothing Then RemoveHandler _Document.EndPrint, AddressOf f_Document_EndPrint
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>Recalcule toutes les pages depuis le début.</summary>
    Private Sub f_Reconstruire()
        RaiseEvent OnReBuild()
        ' Going back to the first page matters because the new layout may have fewer pages than
        ' the old one.
        ppc_Apercu.StartPage = 0
        ppc_Apercu.InvalidatePreview()
    End Sub

    ' Fin du calcul des pages (aperçu ou impression) : l'appelant donne le nombre de pages.
    Private Sub f_Document_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        Dim iNb As Integer = 0
        RaiseEvent GetPageCount(iNb)
        ' EndPrint also fires after a real print, so printing refreshes the count too.
        _NbPages = Math.Max(iNb, 1)
        f_Afficher_Page()
    End Sub

    Private Sub f_Aller_Page(ByVal p_Page As Integer)
        ' Clamped to the known pages: with 3 pages, ">" from index 2 asks for 3 and stays on 2,
        ' and "<" from 0 asks for -1 and stays on 0.
        ppc_Apercu.StartPage = Math.Max(0, Math.Min(_NbPages - 1, p_Page))
        f_Afficher_Page()
    End Sub

    Private Sub f_Afficher_Page()
        lbl_Page.Text = "Page " & (ppc_Apercu.StartPage + 1) & " / " & _NbPages
    End Sub

    Private Sub f_Ajustement_Change(ByVal sender As Object, ByVal e As EventArgs)
        ' An index of -1 means the selection was cleared and maps to no setting.
        If cbo_Ajustement.SelectedIndex < 0 Then Return
        PrintAdjustment = s_Ajustements(cbo_Ajustement.SelectedIndex)
        f_Reconstruire()
    End Sub

    Private Sub f_Zoom_Change(ByVal sender As Object, ByVal e As EventArgs)
        ' Index 0 ("Auto") restores AutoZoom; any other choice sets Zoom, which turns AutoZoom off
        ' in PrintPreviewControl.
        If cbo_Zoom.SelectedIndex <= 0 Then
            ppc_Apercu.AutoZoom = True
        Else
            ppc_Apercu.Zoom = s_Zooms(cbo_Zoom.SelectedIndex)
        End If
    End Sub

    Private Sub f_Mise_En_Page(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Using dlg As New PageSetupDialog With {.Document = _Document}
                ' The page setup changes the document's settings, so the pages are computed again.
                If dlg.ShowDialog(Me) = DialogResult.OK Then f_Reconstruire()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Text)
        End Try
    End Sub

    Private Sub f_Imprimer(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Using dlg As New PrintDialog With {.Document = _Document, .UseEXDialog = True}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            End Using
            ' The preview has already run through the document, so the caller resets it before the
            ' real print starts at page one.
            RaiseEvent OnReBuild()
            _Document.Print()
        Catch ex As Exception
            ' Errors from the dialogs or from printing are shown in a message instead of escaping
            ' the button handler.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Text)
        End Try
    End Sub

End Class
