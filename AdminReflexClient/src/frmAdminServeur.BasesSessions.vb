' Drives two tabs of the server administration form: the list of declared databases and the
' history of sessions. Each list is filled through _App_Serveur into a typed dataset and wrapped
' in a new DataView bound to its grid. A filter routine then builds a RowFilter from the check
' boxes, text boxes and the grid filter control, sorts the view, selects the first row and
' refreshes the status display. Cell-format handlers colour the rows, and the zoom actions chain
' the tabs: a database opens its sessions, and a session opens its modification history. Grid and
' filter events do nothing until _FormulaireCharge is set.
Imports System.Windows.Forms
Imports ReflexClient.Common
Imports Microsoft.VisualBasic
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports System.Data

Partial Public Class frmAdminServeur
    Inherits System.Windows.Forms.Form

#Region "Liste des bases"

    ''' <summary>
    ''' Detaches Base_FormatterCellules from each VSDataGridTextBoxColumn of the first table style
    ''' only. Any exception is swallowed, so calling it before the grid has styles or columns raises
    ''' nothing.
    ''' </summary>
    Private Sub Base_Deconnecter_Evenements()
        Dim col As DataGridColumnStyle

        Try
            If gri_ListeBases.TableStyles.Count > 0 Then
                For Each col In gri_ListeBases.TableStyles(0).GridColumnStyles
                    If TypeOf (col) Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Base_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' SetRowBrushes sets the default row brushes first, and the code below only overrides them for
    ''' rows whose type column is not "standard". The Administrer button is toggled only while
    ''' column 0 of the selected row is being painted, so its visibility follows the selection as
    ''' the grid repaints. A selected non-standard row shows the button, and a selected standard row
    ''' hides it.
    ''' </summary>
    Private Sub Base_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_ListeBases.SetRowBrushes(e)

        If gri_ListeBases.Item(e.Row, _ctIndexColonneTypeBase).ToString() <> "standard" Then
            If e.RowState = eDataGridRowState.Selected Then
                e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.NavajoWhite)
                If e.Column = 0 Then
                    btn_Administrer.Visible = True
                End If
            Else
                e.BackBrush = New System.Drawing.SolidBrush(System.Drawing.Color.BlanchedAlmond)
                e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            End If
        ElseIf e.RowState = eDataGridRowState.Selected AndAlso e.Column = 0 Then
            btn_Administrer.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' ds_ListeBase is refilled in place, but a new DataView is created on each call, so the
    ''' previous RowFilter and Sort are lost until Base_Filtrer_Liste applies them again.
    ''' Base_Chercher_ERP must run after the fill because it scans the refreshed rows.
    ''' </summary>
    Private Sub Base_Charger_liste()
        _App_Serveur.Fill_Liste_Base(ds_ListeBase)

        dv_ListeBase = New DataView
        dv_ListeBase.Table = ds_ListeBase.crmx_base
        Me.gri_ListeBases.DataSource = dv_ListeBase
        Me.gri_ListeBases.DataMember = ""

        ' Reattaches the filter control to the grid after its data source has been replaced.
        grf_ListeBases.DataGrid = Me.gri_ListeBases

        Base_Filtrer_Liste()
        Base_Chercher_ERP()
    End Sub

    ''' <summary>
    ''' Sets the flag as soon as one active row has a type_client other than "standard", and stops
    ''' scanning there. The add button and the popup entry are disabled while the flag is set, and
    ''' Base_Nouveau checks the same flag. As a result, no new database dialog opens through this
    ''' form once an active non-standard database exists.
    ''' </summary>
    Private Sub Base_Chercher_ERP()
        Me._Flag_Base_ERP_declaree = False

        For Each crmxBaseRow As dsBase0.crmx_baseRow In ds_ListeBase.crmx_base.Rows
            If crmxBaseRow.type_client <> "standard" And crmxBaseRow.actif Then
                Me._Flag_Base_ERP_declaree = True
                Exit For
            End If
        Next

        btn_bar_Base_Ajouter.Enabled = Not Me._Flag_Base_ERP_declaree
        pop_ts_NouveauBase.Enabled = Not Me._Flag_Base_ERP_declaree
    End Sub

    ''' <summary>
    ''' The machine text first goes through _oSoundex.InitSearchRank, and its Ref_Exactly result
    ''' becomes a starts-with filter on nom_machine. Inactive databases are excluded unless the
    ''' check box is ticked.
    ''' </summary>
    Private Sub Base_Filtrer_Liste()
        Dim sFiltre As String

        sFiltre = ""

        _oSoundex.InitSearchRank(txt_FiltreBaseMachine.BoxText)
        SqlTools.addLikeStartFilter(sFiltre, _oSoundex.Ref_Exactly, New String() {"nom_machine"})

        If Not (Me.chk_FiltreBaseInactive.Checked) Then
            SqlTools.addAnd(sFiltre, "actif = 1")
        End If

        ' On a syntax error in the grid filter, the clause "1=2" matches no row, so the grid shows
        ' nothing instead of silently ignoring the user's filter.
        If grf_ListeBases.SyntaxError Then
            SqlTools.addAnd(sFiltre, "1=2")
        Else
            SqlTools.addAnd(sFiltre, grf_ListeBases.Filter)
        End If

        ' With CaseSensitive False, string comparisons in the filter ignore case. If the combined
        ' expression is rejected when assigned, the filter is cleared and every row is shown.
        Try
            dv_ListeBase.Table.CaseSensitive = False
            dv_ListeBase.RowFilter = sFiltre
        Catch
            dv_ListeBase.RowFilter = ""
        End Try

        ' Selecting row 0 gives CurrentRowIndex a valid position for the modify, zoom and
        ' administer actions that follow.
        dv_ListeBase.Sort = "id_base"

        If dv_ListeBase.Count > 0 Then
            Me.gri_ListeBases.Select(0)
        End If

        Formulaire_afficher_statut()
    End Sub

    ''' <summary>
    ''' Id_base 0 opens the ERP dialog in creation mode. The dialog is shown only if
    ''' Formulaire_Configurer returns True, and the list is reloaded only on OK. The form is
    ''' disposed in either case.
    ''' </summary>
    Sub Base_Nouveau()
        Dim f As New frmDialogBaseERP

        If Not Me._Flag_Base_ERP_declaree Then
            With f
                .Id_base = 0
                .App_Serveur = _App_Serveur
                .StartPosition = FormStartPosition.CenterParent

                If .Formulaire_Configurer(_oBag, eModeSaisie.Nouveau) AndAlso .ShowDialog() = DialogResult.OK Then
                    Base_Charger_liste()
                End If

                .Dispose()
            End With
        End If
    End Sub

    ''' <summary>
    ''' CurrentRowIndex is a position in dv_ListeBase, the filtered and sorted view the grid is
    ''' bound to, so the row read here is the one on screen. Standard databases open frmDialogBase,
    ''' which is configured without _oBag. All other types open frmDialogBaseERP. The Exit Sub keeps
    ''' the two dialogs exclusive.
    ''' </summary>
    Sub Base_Modifier()
        If Me.gri_ListeBases.CurrentRowIndex = -1 Then
            Exit Sub
        End If

        Dim crmxBaseRow As dsBase0.crmx_baseRow
        crmxBaseRow = dv_ListeBase.Item(Me.gri_ListeBases.CurrentRowIndex).Row

        If crmxBaseRow.type_client = "standard" Then
            Dim f As New frmDialogBase

            f.Id_base = crmxBaseRow.id_base
            f.App_Serveur = _App_Serveur
            f.StartPosition = FormStartPosition.CenterParent

            If f.Formulaire_Configurer(eModeSaisie.Modifier) AndAlso f.ShowDialog() = DialogResult.OK Then
                Base_Charger_liste()
            End If

            f.Dispose()
            f = Nothing
            Exit Sub
        End If

        Dim fERP As New frmDialogBaseERP

        fERP.Id_base = crmxBaseRow.id_base
        fERP.App_Serveur = _App_Serveur
        fERP.StartPosition = FormStartPosition.CenterParent

        If fERP.Formulaire_Configurer(_oBag, eModeSaisie.Modifier) AndAlso fERP.ShowDialog() = DialogResult.OK Then
            Base_Charger_liste()
        End If

        fERP.Dispose()
        fERP = Nothing
    End Sub

    ''' <summary>
    ''' Moves to the sessions tab and writes the database id into the session base filter.
    ''' Session_Charger_liste converts that text with Val and passes it to Fill_Liste_Session. A
    ''' wait cursor is shown during the reload.
    ''' </summary>
    Sub Base_Zoomer()
        If Me.gri_ListeBases.CurrentRowIndex = -1 Then
            Exit Sub
        End If

        Dim crmxBaseRow As dsBase0.crmx_baseRow
        crmxBaseRow = dv_ListeBase.Item(Me.gri_ListeBases.CurrentRowIndex).Row

        Me.Ongr_AdminServeur.SelectedTab = Me.ong_Sessions
        Me.txt_FiltreSessionBase.BoxText = CStr(crmxBaseRow.id_base)
        Cursor.Current = Cursors.WaitCursor
        Me.Session_Charger_liste()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Acts only on non-standard databases. The application layer must connect to that database
    ''' before frmAdminClient is opened with it. If the connection fails, ErrorMsg is shown and no
    ''' form opens. Standard rows are ignored without any message.
    ''' </summary>
    Sub Base_Administrer()
        If Me.gri_ListeBases.CurrentRowIndex = -1 Then
            Exit Sub
        End If

        Dim crmxBaseRow As dsBase0.crmx_baseRow
        crmxBaseRow = dv_ListeBase.Item(Me.gri_ListeBases.CurrentRowIndex).Row

        If crmxBaseRow.type_client <> "standard" Then
            If Not g_AppLayer.Connexion_Base_ERP(crmxBaseRow, False, False) Then
                MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
                Exit Sub
            End If

            Dim f As New frmAdminClient

            If f.Formulaire_Configurer(_oBag, g_AppLayer) Then f.ShowDialog()

            f.Dispose()
            f = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The _FormulaireCharge guard prevents double-clicks from opening a dialog before the form has
    ''' finished loading.
    ''' </summary>
    Private Sub gri_ListeBases_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeBases.DoubleClick
        If Not Me._FormulaireCharge Then Exit Sub
        Me.Base_Modifier()
    End Sub

    ''' <summary>
    ''' The guard also prevents filtering while the form is still loading, when dv_ListeBase may not
    ''' exist yet.
    ''' </summary>
    Private Sub grf_ListeBases_FilterChanged() Handles grf_ListeBases.FilterChanged
        If Not Me._FormulaireCharge Then Exit Sub
        Me.Base_Filtrer_Liste()
    End Sub

    Private Sub pop_ts_nouveauBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_NouveauBase.Click
        Base_Nouveau()
    End Sub
    Private Sub pop_ts_modifierBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_ModifierBase.Click
        Base_Modifier()
    End Sub
    Private Sub pop_ts_ZoomBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_ZoomBase.Click
        Base_Zoomer()
    End Sub

#End Region

#Region "Liste des sessions"

    ''' <summary>
    ''' Builds 14 columns in code. Their indices 0 to 13 are the column numbers tested in
    ''' Session_FormatterCellules: 6 is Message and 8 is nb_modifs_out. Each column gets the
    ''' CellFormat handler, which Session_Deconnecter_Evenements later removes. The style's
    ''' MappingName must equal the DataTable name crmx_session, or the grid will not apply it to the
    ''' bound view.
    ''' </summary>
    Private Sub Session_Init_Grille()
        ' ajouter les colonnes de grille de données par programme

        Dim st As DataGridTableStyle
        Dim tx(13) As VSDataGridTextBoxColumn

        Dim i As Integer

        st = New DataGridTableStyle
        For i = 0 To 13
            tx(i) = New VSDataGridTextBoxColumn(i)
            AddHandler tx(i).CellFormat, AddressOf Session_FormatterCellules
        Next

        With gri_ListeSession
            .CaptionText = g_Local.GetText(Asy.IdRes, "_#0049", "Historique des sessions sur le serveur")
            ' "Historique des sessions sur le serveur"
            .TableStyles.Add(st)
        End With

        With st
            .GridColumnStyles.AddRange(tx)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = "crmx_session"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = System.Drawing.Color.Cyan
        End With

        With tx(0)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0019", "Id Session")
            ' "Id Session"
            .MappingName = "id_Session"
            .Width = 45
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
        End With

        With tx(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0041", "Id Base")
            ' "Id Base"
            .MappingName = "id_base"
            .Width = 45
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroYesHide
        End With

        With tx(2)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0042", "Machine")
            ' "Machine"
            .MappingName = "nom_machine"
            .Width = 100
        End With

        With tx(3)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0043", "Nom Base")
            ' "Nom Base"
            .MappingName = "nom_base"
            .Width = 100
        End With

        With tx(4)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0260", "Utilisateur")
            ' "Utilisateur"
            .MappingName = "user_windows"
            .Width = 100
        End With

        With tx(5)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0050", "Type session")
            ' "Type session"
            .MappingName = "lib_type_session"
            .Width = 80
        End With

        With tx(6)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0051", "Message")
            ' "Message"
            .MappingName = "Message"
            .Width = 60
            .Autosize = True
        End With

        With tx(7)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0052", "Terminée")
            ' "Terminée"
            .MappingName = "session_terminee"
            .Width = 50
            .ColumnType = eTextBoxColumnType.Boolean
        End With

        With tx(8)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0053", "Cli->Serv (Enreg Modifiés)")
            ' "Cli->Serv (Enreg Modifiés)"
            .MappingName = "nb_modifs_out"
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
            .Width = 60
        End With

        With tx(9)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0054", "Serv->Cli (Enreg Modifiés)")
            ' "Serv->Cli (Enreg Modifiés)"
            .MappingName = "nb_modifs_in"
            .Width = 60
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
        End With

        With tx(10)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0055", "Début")
            ' "Début"
            .MappingName = "date_debut"
            .Width = 110
            .ColumnType = eTextBoxColumnType.DateTime
            ' The start column shows the full date and time, while the end column shows only the
            ' time of day, on the assumption that a session ends on the day it started.
            .Format = "yyyy-MM-dd HH:mm:ss"
        End With

        With tx(11)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0056", "Fin")
            ' "Fin"
            .MappingName = "date_fin"
            .Width = 50
            .ColumnType = eTextBoxColumnType.DateTime
            .Format = "HH:mm:ss"
        End With

        With tx(12)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0057", "Durée")
            ' "Durée"
            .MappingName = "duree"
            .Width = 40
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroYes
            .RightUnit = "s"
        End With

        With tx(13)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0113", "Nb erreurs")
            ' "Nb erreurs"
            .MappingName = "nb_erreurs"
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
            .Width = 60
        End With

        ' Runs after every column is added, so the Message column, the only one marked Autosize,
        ' can be sized.
        gri_ListeSession.CalcAutosize()
    End Sub

    ''' <summary>
    ''' Mirrors Base_Deconnecter_Evenements for the session grid: only the first table style is
    ''' examined, and errors are swallowed.
    ''' </summary>
    Private Sub Session_Deconnecter_Evenements()
        Dim col As DataGridColumnStyle

        Try
            If gri_ListeSession.TableStyles.Count > 0 Then
                For Each col In gri_ListeSession.TableStyles(0).GridColumnStyles
                    If TypeOf (col) Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Session_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' In column 6, a message ending with " PROGRESS" is shown light yellow. Any other message that
    ''' neither ends with " OK" nor contains " OK " is shown yellow. For example, "Sync OK" and
    ''' "Sync OK done" keep their default colours, while "Sync failed" turns yellow. In column 8,
    ''' Val reads the cell, and text that is not numeric yields 0 and keeps the default colours.
    ''' </summary>
    Private Sub Session_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        Dim resval As Double
        gri_ListeSession.SetRowBrushes(e)

        Select Case e.Column

            Case 6 ' Message
                If gri_ListeSession.Item(e.Row, e.Column).ToString().EndsWith(" PROGRESS") Then
                    e.BackBrush = New System.Drawing.SolidBrush(System.Drawing.Color.LightYellow)
                    e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                ElseIf Not (gri_ListeSession.Item(e.Row, e.Column).ToString().EndsWith(" OK")) _
                      AndAlso Not (gri_ListeSession.Item(e.Row, e.Column).ToString().Contains(" OK ")) Then
                    e.BackBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Yellow)
                    e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                End If

            Case 8 ' Modifs out
                resval = Val(gri_ListeSession.Item(e.Row, e.Column))
                If resval > 0 Then
                    e.BackBrush = New System.Drawing.SolidBrush(System.Drawing.Color.LightBlue)
                    e.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                End If

        End Select

    End Sub

    Private Sub gri_ListeSession_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeSession.DoubleClick
        If Not Me._FormulaireCharge Then Exit Sub
        Me.Session_Modifier()
    End Sub

    Private Sub grf_ListeSession_FilterChanged() Handles grf_ListeSession.FilterChanged
        If Not Me._FormulaireCharge Then Exit Sub
        Me.Session_Filtrer_Liste()
    End Sub


    ''' <summary>
    ''' The end date defaults to Today when its picker is empty. Without the limit check box, -1 is
    ''' passed instead of the typed count. Val on an empty id or base text gives 0. Unlike the
    ''' database list, a new dsSession1 is created for each load.
    ''' </summary>
    Private Sub Session_Charger_liste()
        Dim dDebut As Date
        Dim dFin As Date
        Dim nbLignesMax As Integer

        dDebut = dat_FiltreSessionDebut.BoxDate
        If dat_FiltreSessionFin.IsNullDate Then
            dFin = Today
        Else
            dFin = dat_FiltreSessionFin.BoxDate
        End If

        If chk_FiltreSessionLimite.Checked Then
            nbLignesMax = txt_FiltreSessionLimite.GetIntegerValue
        Else
            nbLignesMax = -1
        End If

        ds_ListeSession = New dsSession1

        _App_Serveur.Fill_Liste_Session(ds_ListeSession, _
                                            CInt(Val(txt_FiltreSessionId.BoxText)), CInt(Val(txt_FiltreSessionBase.BoxText)), _
                                            dDebut, dFin, nbLignesMax)

        dv_ListeSession = New DataView
        dv_ListeSession.Table = ds_ListeSession.crmx_session
        Me.gri_ListeSession.DataSource = dv_ListeSession
        Me.gri_ListeSession.DataMember = ""

        grf_ListeSession.DataGrid = Me.gri_ListeSession

        Session_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' In a DataView LIKE expression, * is the wildcard, so the error check box keeps only messages
    ''' without "OK" anywhere. SDOC sessions are hidden unless their check box is ticked. Sorting by
    ''' id_Session descending puts the highest ids first.
    ''' </summary>
    Private Sub Session_Filtrer_Liste()
        Dim sFiltre As String

        sFiltre = ""

        If Me.chk_FiltreSessionErreur.Checked Then
            SqlTools.addAnd(sFiltre, "message not like '*OK*'")
        End If

        If Not (Me.chk_FiltreSessionDoc.Checked) Then
            SqlTools.addAnd(sFiltre, "type_session <> 'SDOC'")
        End If

        If grf_ListeSession.SyntaxError Then
            SqlTools.addAnd(sFiltre, "1=2")
        Else
            SqlTools.addAnd(sFiltre, grf_ListeSession.Filter)
        End If

        Try
            dv_ListeSession.Table.CaseSensitive = False
            dv_ListeSession.RowFilter = sFiltre
        Catch
            dv_ListeSession.RowFilter = ""
        End Try

        dv_ListeSession.Sort = "id_Session desc"

        If dv_ListeSession.Count > 0 Then
            Me.gri_ListeSession.Select(0)
        End If

        Formulaire_afficher_statut()
    End Sub

    ''' <summary>
    ''' ImportRow copies the selected row into the dialog's own dataset, so the dialog works on a
    ''' copy. The dialog result is not checked, and the list is not reloaded afterwards.
    ''' </summary>
    Sub Session_Modifier()
        If Me.gri_ListeSession.CurrentRowIndex = -1 Then
            Exit Sub
        End If

        Dim crmxSessionRow As dsSession1.crmx_sessionRow
        crmxSessionRow = dv_ListeSession.Item(Me.gri_ListeSession.CurrentRowIndex).Row

        Dim f As New frmDialogSession

        f.ds_DetailSession.crmx_session.ImportRow(crmxSessionRow)

        f.StartPosition = FormStartPosition.CenterParent

        If f.Formulaire_Configurer(eModeSaisie.Modifier) Then f.ShowDialog()

        f.Dispose()
        f = Nothing
    End Sub


    ''' <summary>
    ''' Creates the server administration session at most once per form instance. The flag is set
    ''' before the call, so a failing call is not retried.
    ''' </summary>
    Private Sub Session_Creer_Session_Admin_Serveur()
        If Me._flag_Session_Admin_Serveur_Creee Then Exit Sub
        Me._flag_Session_Admin_Serveur_Creee = True

        _App_Serveur.Creation_Session_Administration_Serveur()

    End Sub


    ''' <summary>
    ''' Moves to the history tab with the selected session id as its filter, then reloads that
    ''' history under a wait cursor. This matches the way Base_Zoomer hands a database id to the
    ''' sessions tab.
    ''' </summary>
    Sub Session_Zoomer()
        If Me.gri_ListeSession.CurrentRowIndex = -1 Then
            Exit Sub
        End If

        Dim crmxSessionRow As dsSession1.crmx_sessionRow
        crmxSessionRow = dv_ListeSession.Item(Me.gri_ListeSession.CurrentRowIndex).Row

        Me.Ongr_AdminServeur.SelectedTab = Me.ong_Histo
        Me.txt_FiltreModifHistoSession.BoxText = CStr(crmxSessionRow.id_session)
        Cursor.Current = Cursors.WaitCursor
        Me.ModifHisto_Charger_liste()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The context menu entries delegate to the same routines as the grid double-click.
    ''' </summary>
    Private Sub pop_ts_modifierSession_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_ModifierSession.Click
        Session_Modifier()
    End Sub
    Private Sub pop_ts_ZoomSession_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_ts_ZoomSession.Click
        Session_Zoomer()
    End Sub

#End Region

End Class
