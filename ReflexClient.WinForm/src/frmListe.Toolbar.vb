' Holds the toolbar and menu handlers of the list form. Each action first shifts focus with
' Me.Select(True, True), then delegates to the form's own routines for creating, opening, saving,
' computing, printing, exporting or filtering. Preview and print reload the grid only while
' _RecalculerListe is set, then configure printing before handing off to _oWinPrint. Export takes
' its file type either from the default selection in _dicTypeExportFichier or from the Tag of the
' clicked dropdown entry.
Imports ReflexClient.AppLayer.dicTypeExportFichier
Imports ReflexClient.Common
Imports VSWrapper.VSPrinter

Partial Public Class frmListe
    Inherits System.Windows.Forms.Form

#Region "Classe dans lequel nous encapsulons VSPrinter"
#End Region


#Region "Evènements interceptés"

    ''' <summary>
    ''' Wired to mnu_ListeAfficher.Click. It performs the same reload, with False, as the Calculer
    ''' button.
    ''' </summary>
    Private Sub mnu_ListeRechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ListeAfficher.Click
        Grille_Charger(False)
    End Sub
#End Region

#Region "Evènements GD50"
    ''' <summary>
    ''' Signature for handlers of document reload requests, carrying the sender and an
    ''' ActionRequestEventArgs.
    ''' </summary>
    Public Delegate Sub Recharger_Liste_DocumentsEventHandler(ByVal sender As Object, ByVal e As ReflexClient.Common.ActionRequestEventArgs)
#End Region

#Region "Sélection de la fiche"
    Private Sub btn_ts_Actions_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Nouveau.Click
        ' The same focus shift opens every toolbar action, before any data routine runs.
        Me.Select(True, True)
        Document_Nouveau()
    End Sub
    Private Sub btn_ts_Actions_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Ouvrir.Click
        Me.Select(True, True)
        Action_Ouvrir_Fichier()
    End Sub
    Private Sub btn_ts_Actions_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Enregistrer.Click
        Me.Select(True, True)
        Base_Enregistrer(True)
    End Sub
    Private Sub btn_ts_Actions_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Apercu.Click
        Me.Select(True, True)
        ' A reload happens only when _RecalculerListe is set, otherwise the rows already in the
        ' grid are previewed. Print configuration follows the reload so it applies to the grid's
        ' final content.
        If _RecalculerListe Then Grille_Charger(False)
        Grille_Configurer_impression()

        _oWinPrint.Ouvrir_Apercu()
    End Sub
    Private Sub btn_ts_Actions_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Imprimer.Click
        Me.Select(True, True)
        If _RecalculerListe Then Grille_Charger(False)
        Grille_Configurer_impression()
        _oWinPrint.Impression_Directe()
    End Sub
    Private Sub btn_ts_Actions_Calculer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Calculer.Click
        Me.Select(True, True)
        Grille_Charger(False)
    End Sub
    Private Sub btn_ts_Actions_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Export.ButtonClick
        Me.Select(True, True)
        ' A click on the button body uses the default export type's Id. It passes Nothing because
        ' no dropdown item was involved.
        Grille_Exporter(_dicTypeExportFichier.SelectedItem.Id, Nothing)
    End Sub
    Private Sub btn_ts_Actions_Export_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles btn_ts_Actions_Export.DropDownItemClicked
        Me.Select(True, True)
        ' The Tag of each dropdown item must hold a value convertible to Short, otherwise CType
        ' throws an InvalidCastException. The clicked item is passed along with the type.
        Grille_Exporter(CType(e.ClickedItem.Tag, Short), e.ClickedItem)
    End Sub
    Private Sub btn_FiltreAvance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FiltreAvance.Click
        ' Opens the advanced filter window without the focus shift used by the other actions.
        Filtres_Ouvir_Fenetre_FiltreAvance()
    End Sub

#End Region


End Class
