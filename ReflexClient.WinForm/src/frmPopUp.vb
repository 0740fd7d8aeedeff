''' <summary>
''' Shows a small popup with a title and a text. Assigning Texte resizes the form's height to fit
''' the wrapped text. On each activation the form is pushed back inside the working area of the
''' screen that contains its top-left corner. It closes through the quit picture or a click on the
''' title, and Escape sets DialogResult to Abort.
''' </summary>
Public Class frmPopUp

#Region "Variables - propriétés"
    Public Property Texte() As String
        Get
            Return lbl_Texte.Text
        End Get
        Set(ByVal Value As String)
            lbl_Texte.Text = Value
            f_Adapter_Hauteur()
        End Set
    End Property
    Public Property Titre() As String
        Get
            Return lbl_Titre.Text
        End Get
        Set(ByVal Value As String)
            lbl_Titre.Text = Value
        End Set
    End Property
#End Region

#Region "Construction - destruction"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        lbl_Titre.Text = ""

        lbl_Texte.Text = ""
    End Sub
#End Region

#Region "Saisie"
    Private Sub Pic_Quitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Quitter.Click
        Close()
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Setting DialogResult to Abort closes the form when it was shown with ShowDialog.
        If e.KeyCode = Keys.Escape Then Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub
#End Region

#Region "Méthodes - fonctions"
    Public Sub SetIconWarning()
        ' The first image of ImageList1 serves as the warning icon.
        pic_Info.Image = ImageList1.Images(0)
    End Sub
#End Region

#Region "Comportementaux - is-do"
    Private Sub frmPopUp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            Dim ecran As Screen = Screen.FromPoint(Location)

            ' Example: with a working area at Left 0 and Width 1920, a form 400 wide whose Right
            ' is 2000 moves to Left 1520. The empty Catch discards any error from this
            ' repositioning.
            If (Right > (ecran.WorkingArea.Left + ecran.WorkingArea.Width)) Then
                Left = (ecran.WorkingArea.Left + ecran.WorkingArea.Width) - Width
            End If
            If (Bottom > (ecran.WorkingArea.Top + ecran.WorkingArea.Height)) Then
                Top = (ecran.WorkingArea.Top + ecran.WorkingArea.Height) - Height
            End If
        Catch
        End Try

    End Sub
    Private Sub f_Adapter_Hauteur()
        Dim g As Graphics = lbl_Texte.CreateGraphics()
        ' The height restarts from 80 on every assignment, so a shorter text shrinks the form
        ' again. Example: a label 40 tall whose text measures 70 adds 30, giving 110.
        Me.Height = 80
        Dim diff As Integer = CType(g.MeasureString(lbl_Texte.Text, lbl_Texte.Font, lbl_Texte.Width).Height, Integer) - lbl_Texte.Height
        If diff > 0 Then Me.Height += diff
        g.Dispose()
    End Sub
    Private Sub lbl_Titre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Titre.Click

        Me.Close()

    End Sub
#End Region

End Class
