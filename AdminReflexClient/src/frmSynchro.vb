' Shows a synchronisation progress window with two rows, each made of a status label, a progress
' bar and a percentage text. ModifieEtatProgression1 drives the first row and resets the second,
' and ModifieEtatProgression2 then fills the second row. The second row moves up and the window
' shrinks when the first label is empty. Both methods repaint at once.
Imports CalreVo.Kernel.SystemTools

Public Class frmSynchro

    Private _XScaleFactor As Single = 1
    Private _YScaleFactor As Single = 1

    Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Initialiser le formulaire
        Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' A percentage of -1 hides the bar and the percentage text and keeps only the label. Every
    ''' call clears the second row, so for each step callers set row 1 before row 2.
    ''' </summary>
    Public Sub ModifieEtatProgression1(p_Pourcentage As Short, p_Etat As String)

        lbl_TexteEtatSynchro1.Text = p_Etat

        If p_Pourcentage = -1 Then
            bar_ProgressionSynchro1.Visible = False
            txt_PourcentageProgressionSynchro1.Visible = False
        Else
            bar_ProgressionSynchro1.Visible = True
            txt_PourcentageProgressionSynchro1.Visible = True

            ' A value outside the bar's Minimum to Maximum range makes the ProgressBar throw.
            bar_ProgressionSynchro1.Value = CInt(p_Pourcentage)
            txt_PourcentageProgressionSynchro1.Text = CInt(p_Pourcentage) & " %"
        End If

        ModifieEtatProgression2(-1, "")

        ' Repainting and pumping messages keeps the window current while the caller works on the
        ' UI thread.
        Refresh()
        Application.DoEvents()

    End Sub
    Public Sub ModifieEtatProgression2(p_Pourcentage As Short, p_Etat As String)

        lbl_TexteEtatSynchro2.Text = p_Etat
        If p_Pourcentage = -1 Then
            bar_ProgressionSynchro2.Visible = False
            txt_PourcentageProgressionSynchro2.Visible = False

            bar_ProgressionSynchro2.Value = 0
            txt_PourcentageProgressionSynchro2.Text = ""
        Else
            bar_ProgressionSynchro2.Visible = True
            txt_PourcentageProgressionSynchro2.Visible = True

            bar_ProgressionSynchro2.Value = CInt(p_Pourcentage)
            txt_PourcentageProgressionSynchro2.Text = CInt(p_Pourcentage) & " %"

            ' When the first label is empty, row 2 takes row 1's place. For example, a Y factor of
            ' 1.25 gives Height CInt(122.5) = 122, because CInt rounds halves to even.
            If lbl_TexteEtatSynchro1.Text = "" Then
                lbl_TexteEtatSynchro2.Top = lbl_TexteEtatSynchro1.Top
                bar_ProgressionSynchro2.Top = bar_ProgressionSynchro1.Top
                txt_PourcentageProgressionSynchro2.Top = txt_PourcentageProgressionSynchro1.Top
                Height = CInt(98 * _YScaleFactor)
            Else
                lbl_TexteEtatSynchro2.Top = CInt(95 * _YScaleFactor)
                bar_ProgressionSynchro2.Top = CInt(135 * _YScaleFactor)
                txt_PourcentageProgressionSynchro2.Top = CInt(153 * _YScaleFactor)
                Height = CInt(180 * _YScaleFactor)
            End If
        End If

        Refresh()
        Application.DoEvents()
    End Sub
    Private Sub Formulaire_Initialiser()

        Formulaire_Localiser()
        SetScaleFactor(Me, _XScaleFactor, _YScaleFactor)

        'On n'affiche pas les barres de progression
        lbl_TexteEtatSynchro1.Text = ""
        ' Both labels start empty, so row 2 takes row 1's place until ModifieEtatProgression1 sets
        ' a text.
        lbl_TexteEtatSynchro2.Text = ""
        bar_ProgressionSynchro1.Visible = False
        txt_PourcentageProgressionSynchro1.Visible = False
        bar_ProgressionSynchro2.Visible = False
        txt_PourcentageProgressionSynchro2.Visible = False

    End Sub

    Private Sub Formulaire_Localiser()

        lbl_EtatSynchro.Text = g_Local.GetText(Asy.IdRes, "_#0108", "Etat :")

    End Sub

End Class
