' Lets the user declare which ERP a database is tied to by choosing from a combo box and
' confirming or cancelling. The constructor localises the captions and fills the combo box before
' the form is shown. The OK button raises a flag and closes the form, and OnClosing reads that
' flag to set the DialogResult and copy the selected id into NomERP.
Imports CalreVo.Controls

Public Class frmDialogTypeERP
    ''' <summary>
    ''' Stays empty unless the form closes through the OK button.
    ''' </summary>
    Private _NomERP As String = ""

    Public ReadOnly Property NomERP() As String
        Get
            Return _NomERP
        End Get
    End Property

    Private dt_ERP As DataTable
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' OnClosing reads only this flag when choosing between OK and Abort.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    Private _ToolTip As New ToolTip
    Private _oVSCtlManager As New VSCtlManager


    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'Touche Escape
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Escape, Annuler or the window's close box all leave this flag false and fall through to
        ' Abort.
        If _Btn_OK_clic Then
            _NomERP = CStr(cbo_ERP.SelectedValueMember)
            DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If
        DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    Private Sub Formulaire_Initialiser()
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        Call Formulaire_Localiser()
        Call Init_Combobox_ERP()
    End Sub

    Private Sub Formulaire_Localiser()
        ' Each caption comes from g_Local by resource key, with the French text passed as a
        ' fallback.
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0223", "Déclaration d'une base ERP", New String() {})
        lbl_Commentaire.Text = g_Local.GetText(Asy.IdRes, "_#0224", "Cette base sera exclusivement liée à un ERP.", New String() {})
        cbo_ERP.LabelText = g_Local.GetText(Asy.IdRes, "_#0127", "Nom de l'ERP", New String() {})
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0123", "Valider", New String() {})
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0124", "Annuler", New String() {})
    End Sub

    Public Sub Init_Combobox_ERP()
        Dim erp_ligne As DataRow
        ' A new table is built on each call, so the list holds only the rows added here: one row
        ' with id "prosper" shown as "Prosper".
        dt_ERP = New DataTable
        With dt_ERP
            .Columns.Add("id", GetType(String))
            .Columns.Add("libelle", GetType(String))

            erp_ligne = .NewRow
            erp_ligne!id = "prosper"
            erp_ligne!libelle = "Prosper"
            .Rows.Add(erp_ligne)

        End With

        With cbo_ERP
            .DataSource = dt_ERP
            .DisplayMember = "libelle"
            .ValueMember = "id"
            ' Index 0 preselects the only row, so the dialog opens with a value already chosen.
            .SelectedIndex = 0
        End With
    End Sub

    Private Sub btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As System.Object, e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

End Class
