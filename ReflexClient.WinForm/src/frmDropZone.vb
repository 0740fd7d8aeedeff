''' <summary>
''' Petite fenêtre toujours visible où l'on dépose des fichiers (pièces jointes d'un mémo).
''' Chaque fichier déposé est lu et remis par DropEvent (chemin et contenu) ; Echap lève
''' EscapeEvent. SetTexteTemporaire affiche un message quelques secondes puis revient au texte
''' d'attente.
''' </summary>
Public Class frmDropZone
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised once per dropped path that exists as a file, with the file's whole content read into
    ''' memory. Folders and missing paths raise nothing.
    ''' </summary>
    Public Event DropEvent(ByVal sender As Object, ByVal p_path_fichier As String, ByVal p_buffer() As Byte)
    Public Event EscapeEvent(ByVal sender As Object, ByVal e As EventArgs)

    Private ReadOnly lbl_Texte As Label
    Private ReadOnly tmr_Texte As Timer
    ''' <summary>
    ''' Text shown again when a temporary message expires.
    ''' </summary>
    Private _TexteAttente As String = ""

    Public Sub New()
        lbl_Texte = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .AllowDrop = True}
        ' 3000 ms is how long a temporary text stays before Texte_Expire puts the waiting text
        ' back.
        tmr_Texte = New Timer With {.Interval = 3000}
        Me.Controls.Add(lbl_Texte)
        Me.Text = ""
        Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
        Me.ClientSize = New Size(220, 120)
        Me.TopMost = True
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        Me.AllowDrop = True
        Me.BackColor = Color.LightYellow
        ' The label fills the whole form, so drops land on it. It needs its own handlers alongside
        ' the form's Handles clauses.
        AddHandler lbl_Texte.DragEnter, AddressOf Zone_DragEnter
        AddHandler lbl_Texte.DragDrop, AddressOf Zone_DragDrop
        AddHandler tmr_Texte.Tick, AddressOf Texte_Expire
    End Sub

    Public Sub SetTexteAttente(ByVal p_Texte As String)
        _TexteAttente = p_Texte
        ' A running timer means a temporary message is showing. The new waiting text is kept and
        ' only appears when that message expires.
        If Not tmr_Texte.Enabled Then lbl_Texte.Text = p_Texte
    End Sub

    Public Sub SetTexteTemporaire(ByVal p_Texte As String)
        lbl_Texte.Text = p_Texte
        ' Stopping before starting restarts the countdown, so a second message still gets its full
        ' 3 seconds.
        tmr_Texte.Stop()
        tmr_Texte.Start()
    End Sub

    Private Sub Texte_Expire(ByVal sender As Object, ByVal e As EventArgs)
        ' Stopping here makes the timer fire only once per message.
        tmr_Texte.Stop()
        lbl_Texte.Text = _TexteAttente
    End Sub

    Private Sub Zone_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragEnter
        e.Effect = If(e.Data.GetDataPresent(DataFormats.FileDrop), DragDropEffects.Copy, DragDropEffects.None)
    End Sub

    Private Sub Zone_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragDrop
        Dim fichiers As String() = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If fichiers Is Nothing Then Exit Sub
        ' If a file cannot be read, ReadAllBytes throws out of this handler and the files after it
        ' are not handled.
        For Each chemin As String In fichiers
            If IO.File.Exists(chemin) Then
                RaiseEvent DropEvent(Me, chemin, IO.File.ReadAllBytes(chemin))
            End If
        Next
    End Sub

    Private Sub frmDropZone_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview, set in the constructor, lets the form see Escape even when the label has
        ' focus.
        If e.KeyCode = Keys.Escape Then RaiseEvent EscapeEvent(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The timer is not part of a components container, so it is disposed here.
        If disposing Then tmr_Texte.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
