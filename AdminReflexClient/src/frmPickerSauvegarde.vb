''' -----------------------------------------------------------------------------
''' <summary>
''' LE formulaire semi-modal permettant de choisir un fichier de sauvegarde
''' </summary>
''' -----------------------------------------------------------------------------
Partial Public Class frmPickerSauvegarde

    ''' <summary>
    ''' Backup folder searched by Sauvegarde_Charger_Liste; set by Formulaire_Configurer.
    ''' </summary>
    Private _Dossier_Sauvegarde As String
    Private _Nom_Base As String
    ''' <summary>
    ''' Result read by the caller after an OK close; reset to an empty string on each configuration.
    ''' </summary>
    Private _Fichier_Choisi As String = ""
    ''' <summary>
    ''' The DataView wraps the single table and is the grid's data source, so row indexes from the
    ''' grid are view indexes.
    ''' </summary>
    Private ds_Liste As DataSet
    Private dv_Liste As DataView
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As New ToolTip

    Public Sub New()
        MyBase.New()

        'REMARQUE : l'appel de procédure est requis par le Concepteur Windows Form
        InitializeComponent()

        ' Only builds the grid layout. Formulaire_Configurer must be called before showing the
        ' form, because it creates dv_Liste, which selection and filtering use.
        Formulaire_Initialiser()

    End Sub

    Public Property Fichier_Choisi() As String
        Get
            Return _Fichier_Choisi
        End Get
        Set(ByVal Value As String)
            _Fichier_Choisi = Value
        End Set
    End Property

    Private Sub Formulaire_Initialiser()

        ' The form sees keys first, so Escape reaches OnKeyDown whatever control has focus.
        Me.KeyPreview = True

        ' A clicked cell's full file name pops up after one second and stays for two.
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        Formulaire_Localiser()
        Sauvegarde_InitGrille()

    End Sub

    ''' <summary>
    ''' Loads the file list for the given folder and base, then selects the first row.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_DossierSauvegarde As String, ByVal p_NomBase As String)

        Me.Text = g_Local.GetText(IDRES, "_#0177", "Choix d'un fichier de sauvegarde")
        _Dossier_Sauvegarde = p_DossierSauvegarde
        _Nom_Base = p_NomBase
        _Fichier_Choisi = ""
        Sauvegarde_Charger_Liste()
        Sauvegarde_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Unhooks the CellFormat handlers attached in Sauvegarde_InitGrille.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Sauvegarde_Deconnecter_Evenements()
    End Sub

    Private Sub Formulaire_Localiser()

        Me.btn_OK.Text = g_Local.GetText(IDRES, "_#0178", "Sélectionner")
        Me.btn_Annuler.Text = g_Local.GetText(IDRES, "_#0124", "Annuler")

    End Sub

    Private Sub gri_Liste_DoubleClick( _
            ByVal sender As Object, _
            ByVal e As CalreVo.Controls.VSCellPositionEventArgs) _
            Handles gri_Liste.DoubleClick
        ' A double-click behaves like the Select button, so it closes only when a row is current.
        btn_OK_Click(sender, New System.EventArgs())
    End Sub

    Private Sub gri_Liste_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.LeftClick
        ' Null cells get no tooltip; otherwise the tooltip shows that cell's text, which may be
        ' wider than the column.
        If IsDBNull(gri_Liste.Item(e.Row, e.Column)) = False Then
            _ToolTip.SetToolTip(gri_Liste, gri_Liste.Item(e.Row, e.Column))
        End If
    End Sub

    Private Sub gri_Liste_KeyDown( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles gri_Liste.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_OK_Click(sender, New System.EventArgs())
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            ' When shown with ShowDialog, setting DialogResult closes the form. Escape and Cancel
            ' both give Abort, so callers must treat Abort as cancellation.
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub

#Region " Chargement des Données "

    ''' <summary>
    ''' Builds a one-column style. Its MappingName values "dt_fichiers" and "fichier" must match the
    ''' table and column names created in Sauvegarde_Charger_Liste, or the grid falls back to
    ''' default columns.
    ''' </summary>
    Public Sub Sauvegarde_InitGrille()

        Dim ts As New System.Windows.Forms.DataGridTableStyle
        Dim i_Colonnes(0) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim i As Integer
        For i = 0 To i_Colonnes.GetUpperBound(0)
            i_Colonnes(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(i)
            ' Each column's CellFormat is routed to Sauvegarde_FormatterCellules; the matching
            ' RemoveHandler is in Sauvegarde_Deconnecter_Evenements.
            AddHandler i_Colonnes(i).CellFormat, _
                New CalreVo.Controls.VSFormatCellEventHandler( _
                AddressOf Sauvegarde_FormatterCellules)
        Next
        With gri_Liste
            .CaptionText = ""
            .TableStyles.Add(ts)
        End With

        With ts

            .GridColumnStyles.AddRange(i_Colonnes)
            .GridLineColor = System.Drawing.Color.White
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderBackColor = System.Drawing.Color.Gold
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "dt_fichiers"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True

            With i_Colonnes(0)
                .HeaderText = g_Local.GetText(IDRES, "_#0179", "Fichier")
                .MappingName = "fichier"
                CType(i_Colonnes(0), System.Windows.Forms.DataGridTextBoxColumn).ReadOnly = True
                .Width = 300
                .Autosize = True
            End With

        End With

        gri_Liste.CalcAutosize()

    End Sub

    Private Sub Sauvegarde_Charger_Liste()
        Dim dt_Fichiers As DataTable
        Dim dr_Fichier As DataRow
        Dim NomFichier As String

        dt_Fichiers = New DataTable("dt_fichiers")
        dt_Fichiers.Columns.Add("fichier", GetType(System.String))
        ds_Liste = New DataSet("ds_fichiers")
        ds_Liste.Tables.Add(dt_Fichiers)

        ' Matches names with the base name as the second-to-last dot segment before .bak; for base
        ' Compta, "a.Compta.full.bak" matches. The ReadOnly flag adds read-only files to the
        ' normal ones. Dir() with no argument continues this same search, so no other Dir call may
        ' run inside the loop.
        NomFichier = Dir(_Dossier_Sauvegarde & "\" & "*." & _Nom_Base & ".*.bak", FileAttribute.ReadOnly)
        ' Dir returns an empty string when no file is left; an empty folder gives an empty table.
        Do While NomFichier <> ""

            dr_Fichier = dt_Fichiers.NewRow()
            dr_Fichier.Item(0) = NomFichier
            dt_Fichiers.Rows.Add(dr_Fichier)

            NomFichier = Dir()

        Loop

        dv_Liste = New DataView
        dv_Liste.Table = ds_Liste.Tables(0)
        gri_Liste.DataSource = dv_Liste
        gri_Liste.DataMember = ""

    End Sub

    Private Sub Sauvegarde_Deconnecter_Evenements()

        Dim i_ColStyle As IDisposable
        Dim i_VSDGTC As CalreVo.Controls.VSDataGridTextBoxColumn

        ' Errors while unhooking are swallowed so that closing the form never fails here.
        Try
            If gri_Liste.TableStyles.Count > 0 Then
                For Each i_ColStyle In gri_Liste.TableStyles(0).GridColumnStyles
                    If TypeOf i_ColStyle Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                        i_VSDGTC = i_ColStyle
                        RemoveHandler i_VSDGTC.CellFormat, _
                            AddressOf Sauvegarde_FormatterCellules
                    End If
                Next
            End If
        Catch
            'Rien
        End Try

    End Sub

    Private Sub Sauvegarde_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        ' Applies the grid's row brushes.
        gri_Liste.SetRowBrushes(e)
        Return

    End Sub

    Private Sub Sauvegarde_Filtrer_Liste()

        ' Clears any filter and sort so the full list shows in load order.
        dv_Liste.RowFilter = ""
        dv_Liste.Sort = ""
        If dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If
        ' Focus goes to the Select button after the first row is highlighted.
        btn_OK.Select()

    End Sub

    Private Function Sauvegarde_Select() As Boolean

        ' CurrentRowIndex is -1 when no row is current; then nothing is chosen and the form stays
        ' open.
        If gri_Liste.CurrentRowIndex = -1 Then
            Return (False)
        Else
            Dim dr_Fichier As DataRow
            ' Reading through the view rather than the table keeps the pick aligned with the row
            ' shown, even after a header-click sort.
            dr_Fichier = dv_Liste(gri_Liste.CurrentRowIndex).Row
            _Fichier_Choisi = dr_Fichier.Item(0)
            Return (True)
        End If

    End Function

#End Region

    Private Sub btn_OK_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btn_OK.Click
        If Sauvegarde_Select() = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btn_Annuler_Click( _
                ByVal sender As System.Object, _
                ByVal e As System.EventArgs) _
                Handles btn_Annuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

End Class
