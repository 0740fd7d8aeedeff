' Shows a small popup with a title and a text, and grows the popup's height so that wrapped text
' fits. Clicking the close picture or the title closes it, and Escape sets the dialog result to
' Abort. Each time it is activated, the form is pulled back inside the working area of its screen.
Imports CalreVo.Kernel

Public Class frmPopUp

#Region "Initialisations"

    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        lbl_Titre.Text = ""

        lbl_Titre.Text = ""


        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub
    ''' <summary>
    ''' Setting the text resizes the form immediately, measuring against the label's current width.
    ''' </summary>
    Public Overloads Property Texte() As String
        Get
            Return lbl_Texte.Text
        End Get
        Set(ByVal Value As String)
            lbl_Texte.Text = Value
            f_Adapter_Hauteur()
        End Set
    End Property
    Public Overloads Property Titre() As String
        Get
            Return lbl_Titre.Text
        End Get
        Set(ByVal Value As String)
            lbl_Titre.Text = Value
        End Set
    End Property

#End Region

#Region "Gestion événement"

    Private Sub Pic_Quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Quitter.Click
        Me.Close()
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyCode = Keys.Escape) Then
            ' On a form shown with ShowDialog, setting DialogResult closes the form.
            DialogResult = DialogResult.Abort
        End If
    End Sub

    Public Sub SetIconWarning()
        ' Replaces the info picture with the first image of ImageList1.
        pic_Info.Image = ImageList1.Images(0)
    End Sub


#End Region

#Region "Gestion mise à jour"

    Private Sub frmPopUp_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Try

            ' The screen is picked from the top-left corner. For example, with a working area
            ' starting at 0 and 1920 wide, a 300-wide form at Left 1800 has Right 2100, so Left
            ' becomes 1620. Any error is swallowed so that activation never fails.
            Dim oScreen As Screen = Screen.FromPoint(Me.Location)

            If Me.Right > oScreen.WorkingArea.Left + oScreen.WorkingArea.Width Then
                Me.Left = oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - Me.Width
            End If

            If Me.Bottom > oScreen.WorkingArea.Top + oScreen.WorkingArea.Height Then
                Me.Top = oScreen.WorkingArea.Top + oScreen.WorkingArea.Height - Me.Height
            End If
        Catch
        End Try
    End Sub
#End Region

#Region "Méthodes privées"
    Private Sub f_Adapter_Hauteur()
        Dim g As Graphics = lbl_Texte.CreateGraphics
        ' Height is reset to 80 on each call, so shorter text also shrinks the form.
        Me.Height = 80

        Dim oTaille As SizeF = g.MeasureString(lbl_Texte.Text, lbl_Texte.Font, lbl_Texte.Width)

        ' Overflow is the measured wrapped height minus the label height. For example, 52 measured
        ' against a 30-pixel label makes the form 102 high.
        Dim décalage As Integer = CInt(oTaille.Height) - lbl_Texte.Height

        If décalage > 0 Then
            Me.Height += décalage
        End If
        g.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Clicking the title also closes the popup.
    ''' </summary>
    Private Sub lbl_Titre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Titre.Click
        Me.Close()
    End Sub
End Class
