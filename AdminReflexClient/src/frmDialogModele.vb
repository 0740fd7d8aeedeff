' Dialog offering to create a demonstration base from a chosen model. Formulaire_Configurer fills
' the combo from the subfolders of DataInitServer beside the executable and pre-selects the one
' matching the current language. It returns False after showing an error when DataInitServer, its
' "defaut" subfolder, or any other model folder is missing, and the caller should then not show
' the form. On OK, the chosen folder name is left in ModeleChoisi. Both buttons close the modal
' form simply by setting DialogResult.
Imports System.IO
Imports CalreVo.Kernel

Public Class frmDialogModele

    ''' <summary>
    ''' Stays "" unless OK was clicked, so callers should check DialogResult first.
    ''' </summary>
    Public ModeleChoisi As String = ""

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub

    Private Sub Formulaire_Initialiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0188", "Base de démonstration")

        lbl_Message.Text = g_Local.GetText(Asy.IdRes, "_#0189", "Voulez-vous lancer la création automatique d'une base de Démonstration ?")
        lbl_Modele.Text = g_Local.GetText(Asy.IdRes, "_#0190", "Modèle") & " :"
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0191", "OK")

        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0124", "Annuler")

    End Sub

    Public Function Formulaire_Configurer() As Boolean

        Return Serveur_Charger_Combo_Modeles()

    End Function

    Private Function Serveur_Charger_Combo_Modeles() As Boolean
        ' Keyed on the folder name, so reading Values later yields the models in sorted order.
        Dim l_ListeModeles As New SortedList
        Dim rep_modeles As String
        Dim rep_defaut As String
        Dim l_modele As String
        '------------------------------------------------------

        rep_modeles = Application.StartupPath & "\DataInitServer"
        rep_defaut = rep_modeles & "\defaut"

        If Not My.Computer.FileSystem.DirectoryExists(rep_modeles) Then
            MsgBox("Internal error : unable to find the '\DataInitServer' subdirectory.", MsgBoxStyle.Critical, "ReflexClient-Administration")
            Return False
        End If

        If Not My.Computer.FileSystem.DirectoryExists(rep_defaut) Then
            MsgBox("Internal error : unable to find the '\defaut' subdirectory.", MsgBoxStyle.Critical, "ReflexClient-Administration")
            Return False
        End If

        'Lister les modèles disponibles
        For Each Repertoire As String In My.Computer.FileSystem.GetDirectories(rep_modeles)
            l_modele = Path.GetFileName(Repertoire)
            ' Skips every folder whose name starts with "defaut" in any case, for example
            ' "Defaut_en", so reference data is never offered as a model.
            If l_modele.ToLower.StartsWith("defaut") Then Continue For
            l_ListeModeles.Add(l_modele, l_modele)
        Next

        If l_ListeModeles.Count = 0 Then
            MsgBox("Internal error : unable to find any model in the '\DataInitServer' subdirectory", MsgBoxStyle.Critical, "ReflexClient-Administration")
            Return False
        End If

        'Enrichir le combo
        For Each l_modele In l_ListeModeles.Values
            cbo_Serveur_Modeles.Items.Add(l_modele)
        Next

        'Pointer sur la version de la langue courante
        For i = cbo_Serveur_Modeles.Items.Count - 1 To 0 Step -1
            If g_Local.Language = "fr" Then
                'L'item du combo n'a pas de suffixe de langue et a un seul espace => version française
                If cbo_Serveur_Modeles.Items.Item(i).ToString.LastIndexOf("_") <> -1 Then Continue For
                If StringTools.Compter_Occurences(cbo_Serveur_Modeles.Items.Item(i).ToString, " ") <> 1 Then Continue For
                cbo_Serveur_Modeles.SelectedIndex = i
                Exit For
            Else
                'L'item du combo a le suffixe de langue et a un seul espace
                If cbo_Serveur_Modeles.Items.Item(i).ToString.ToLower.EndsWith("_" & g_Local.Language) _
                AndAlso StringTools.Compter_Occurences(cbo_Serveur_Modeles.Items.Item(i).ToString, " ") = 1 Then
                    cbo_Serveur_Modeles.SelectedIndex = i
                    Exit For
                End If
            End If
        Next

        'Dernier recours : premier de la liste
        If cbo_Serveur_Modeles.SelectedIndex = -1 Then cbo_Serveur_Modeles.SelectedIndex = 0

        Return True

    End Function

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' Setting DialogResult on a modal form closes it without calling Close.
        ModeleChoisi = cbo_Serveur_Modeles.SelectedItem
        ' Fermeture par DialogResult
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        ' Fermeture par DialogResult
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

End Class
