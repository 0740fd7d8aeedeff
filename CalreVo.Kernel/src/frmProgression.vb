''' <summary>
''' Fenêtre de progression d'une opération : un titre, une barre (0 à 100) et un texte.
''' </summary>
Public Class frmProgression
    Inherits Form

    Private ReadOnly lbl_Titre As New Label With {.Dock = DockStyle.Top, .Height = 28, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly pgb_Progression1 As New ProgressBar With {.Dock = DockStyle.Top, .Height = 22, .Minimum = 0, .Maximum = 100}
    Private ReadOnly lbl_Progression1 As New Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(420, 96)
        Padding = New Padding(12, 8, 12, 8)
        ' Ajoutés du bas vers le haut (ancrage en haut).
        Controls.Add(lbl_Progression1)
        Controls.Add(pgb_Progression1)
        Controls.Add(lbl_Titre)
    End Sub

    ''' <summary>Titre de l'opération, affiché dans la barre de titre et au-dessus de la barre.</summary>
    Public Property Titre As String
        Get
            Return lbl_Titre.Text
        End Get
        Set(ByVal value As String)
            lbl_Titre.Text = value
            Text = value
        End Set
    End Property

    ''' <summary>Présentation réduite : barre vide, sans texte, fenêtre au premier plan.</summary>
    Public Sub ConfigurerMinimum()
        pgb_Progression1.Value = 0
        lbl_Progression1.Text = ""
        lbl_Progression1.Visible = False
        TopMost = True
    End Sub

    ''' <summary>Avance la barre à p_Valeur (pourcentage, borné à 0..100) ; un texte non vide est affiché dessous.</summary>
    Public Sub ModifierProgression1(ByVal p_Valeur As Short, ByVal p_Texte As String)
        pgb_Progression1.Value = Math.Max(pgb_Progression1.Minimum, Math.Min(pgb_Progression1.Maximum, CInt(p_Valeur)))
        If Not String.IsNullOrEmpty(p_Texte) Then
            lbl_Progression1.Text = p_Texte
            lbl_Progression1.Visible = True
        End If
        Refresh()
    End Sub

End Class
