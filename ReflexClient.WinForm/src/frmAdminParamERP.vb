' Dialog that lists the parameter codes of a remote ERP on the left and the rows of a local
' parameter table on the right, and lets the user copy ERP entries into the local table and then
' save them. The caller creates the form, sets the public environment, table and synchronisation
' fields plus ds_ListeParam2, and then calls Formulaire_Configurer. That call builds both grids,
' loads the ERP list through claAppBaseCRMERP, binds the local dataset and removes from the left
' every code already present on the right. Importing, whether by button, by import-all or by
' dragging onto the right grid, appends new rows to ds_ListeParam2 and removes the source rows
' from the left dataset. When the form closes, OnClosing uses the button flags to decide whether
' to discard, save silently or ask before saving, and the DialogResult is OK only when a save
' succeeded.
Option Explicit On

Imports System.ComponentModel

Imports CalreVo.Constantes
Imports CalreVo.Controls
Imports CalreVo.Kernel

Imports ReflexClient
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class frmAdminParamERP
    ''' <summary>
    ''' Environment id passed to claAppGenerique and claAppBaseCRMERP when Formulaire_Configurer
    ''' runs, so it must be set before that call.
    ''' </summary>
    Public _Id_Env As Integer = 0
    ''' <summary>
    ''' ERP code of the environment, given to claAppBaseCRMERP at configuration time.
    ''' </summary>
    Public _Cod_ERP_Env As String = ""

    ''' <summary>
    ''' Table whose parameters are imported; it is checked by Test_Table_Importable and passed to
    ''' Fill_Liste_Param.
    ''' </summary>
    Public _Id_Table_Param As eSchemaTable
    ''' <summary>
    ''' Display name of that table, shown in the title label and inserted into the error and
    ''' confirmation messages.
    ''' </summary>
    Public _Nom_Table_Param As String = ""
    ''' <summary>
    ''' Local parameter table supplied by the caller; the constructor resets it to Nothing, so it
    ''' must be assigned after New and before Formulaire_Configurer. Its first table needs columns
    ''' starting with id_, cod_erp and lib_, and it is the dataset that receives imports and gets
    ''' saved.
    ''' </summary>
    Public ds_ListeParam2 As DataSet

    ''' <summary>
    ''' Not created in this class; Param_Charger_Liste_1 uses it to read the remote base
    ''' description, so the caller must assign it before Formulaire_Configurer.
    ''' </summary>
    Public _App_Synchro    As claAppSynchroCRM
    ''' <summary>
    ''' Created in Formulaire_Configurer; used to append rows to ds_ListeParam2 and to save it.
    ''' </summary>
    Public _App_Generique  As claAppGenerique

    Private _oBag             As claBag               'Objet contenant les données à transmettre pour la création de cette page
    Private _oBaseERP         As claAppBaseCRMERP     'ERP considéré'
    Private ds_ListeParam1    As dsParamERP0         'DataSet contenant les données de la table à importer à partir de l'ERP
    Private dv_ListeParam1    As DataView            'Dataview sur le dataset destiné à l'affichage de la liste pour la gauche
    Private dv_ListeParam2    As DataView            'Dataview sur le dataset destiné à l'affichage de la liste pour la droite
    ''' <summary>
    ''' Column names of ds_ListeParam2 discovered by Param_Init_grille_2; they stay empty until
    ''' then, and the right-hand sort, the purge and imports all depend on them.
    ''' </summary>
    Private _ColumnName_Id          As String = ""
    Private _ColumnName_Libelle     As String = ""
    Private _ColumnName_Cod_ERP     As String = ""
    ''' <summary>
    ''' Id handed to Add_Row_Liste_Generique for the next imported row; reset to -1 after each ERP
    ''' load and moved to the new row's id plus one after each import.
    ''' </summary>
    Private _NextId As Integer = -1
    Private _FormulaireCharge As Boolean = False   'Drapeau indiquant que le chargement est complet
    Private _ToolTip As ToolTip = New ToolTip()    'Affichage des tips sur le formulaire

    Private _Btn_OK_clic As Boolean = False        'Drapeau positionné lorsque le bouton OK est cliqué
    Private _Btn_Escape_clic As Boolean = False    'Drapeau positionné lorsque le bouton ESC est saisi
    Private _SaisieEnregistree As Boolean = False  'Drapeau positionné lorsque le formulaire a été utilisé et sauvegardé

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Formulaire_Initialiser()
    End Sub

#End Region

#Region " Overrides standards "
    '------------------------------------------------------------------------------------------------------------------------
    'OnClosing
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        ' Cancel button path: handlers are detached and the dialog returns Abort with nothing
        ' saved, even if imports are pending.
        If _Btn_Escape_clic Then
            gri_param1_Deconnecter_Evenements()
            gri_param2_Deconnecter_Evenements()
            Me.DialogResult = DialogResult.Abort
        Else
            ' Any other close (OK, the Escape key, the window close box) tries to save, and
            ' confirmation is asked only when OK was not the trigger. For example, closing via the
            ' close box with pending imports shows the Yes/No prompt, while OK saves directly.
            If Me.Param_Saisie_Enregistrer(Not _Btn_OK_clic) Then
                gri_param1_Deconnecter_Evenements()
                gri_param2_Deconnecter_Evenements()
                ' DialogResult is OK only if a save actually succeeded; declining the prompt or
                ' having nothing to save still closes the form but returns Abort.
                Me.DialogResult = CType(IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Abort), DialogResult)
            Else
                ' Save failed: the close is cancelled and the OK flag is cleared, so a later close
                ' by other means asks for confirmation again.
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' OnKeyDown
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        ' Escape does not set _Btn_Escape_clic, so this close goes through the save branch of
        ' OnClosing and asks for confirmation when imports are pending.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
#End Region

#Region " Initialisations du formulaire "
    '------------------------------------------------------------------------------------------------------------------------
    ' Formulaire_Initialiser
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Formulaire_Initialiser()
        ' Shared tooltip appears after 300 ms and is shown even when the form is not the active
        ' window.
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        ds_ListeParam1 = New dsParamERP0()
        ' Cleared here; the caller provides the local table after construction.
        ds_ListeParam2 = Nothing

        '--- Affichage initial des informations
        Me.Formulaire_Localiser()
        ' Title stays empty until Param_Charger_Liste_1 sets it from the ERP client type.
        Me.Text = ""
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' Formulaire_Configurer
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Public Function Formulaire_Configurer(p_Bag As claBag) As Boolean
        Dim ok As Boolean

        _oBag = p_Bag

        ' Both helpers are built from the environment fields, so _Id_Env and _Cod_ERP_Env must
        ' already be set.
        _App_Generique = New claAppGenerique(_Id_Env, g_WinUser.Id_User)
        _oBaseERP = New claAppBaseCRMERP(_oBag, _Id_Env, _Cod_ERP_Env)

        '--- Configuration de la grille de saisie
        Me.Param_Init_grille_1()

        ' Grid 2 must be configured before any loading because it discovers the id, code and label
        ' column names that Param_Charger_Liste_2, the purge and imports use; an incompatible
        ' table aborts configuration and leaves _FormulaireCharge False.
        If (Not Me.Param_Init_grille_2()) Then
            Formulaire_Configurer = False
            Exit Function
        End If

        '--- Chargement des informations
        ok = Me.Param_Charger_Liste_1()
        ' Any ERP load failure (no declared base, connection refused, table not importable, fill
        ' error) stops configuration here and returns False to the caller.
        If Not ok Then
            Formulaire_Configurer = False
            Exit Function
        End If

        Me.Param_Charger_Liste_2()

        ' Purge runs only once both lists are loaded, so the left grid ends up showing just the
        ' ERP codes missing from the local table.
        Me.Param_Purger_Liste_1()

        ' Selects the first remaining ERP row, counted after the purge, when any is left.
        If ds_ListeParam1.Tables(0).Rows.Count > 0 Then
            gri_Param1.Select(0)
        End If

        _FormulaireCharge = True

        Formulaire_Configurer = True
    End Function
#End Region

#Region " Localiser "
    '------------------------------------------------------------------------------------------------------------------------
    ' Formulaire_localiser
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Formulaire_Localiser()
        ' Each text comes from g_Local by resource key, with the French string as fallback; %1 in
        ' the warning is filled with the application name.
        btn_OK.Text = g_Local.GetText(IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(IdRes, "_#0426", "Annuler")

        lbl_Warning.Text = g_Local.GetText(IdRes, "_#0504", "La liste de gauche énumère les paramètres de l'ERP qui n'existent pas dans %1", "ReflexClient")
    End Sub

#End Region

#Region "Configuration et affichage des grilles "
    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Init_Grille1
    ' On affiche la liste des paramètres qui existent dans l'ERP
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Param_Init_grille_1()
        Dim _dataTable As DataTable
        ' Two columns, indexes 0 and 1, for the ERP code and label fields of dsParamERP0.
        Dim _Columns(1) As VSDataGridTextBoxColumn
        Dim _TableStyle As New DataGridTableStyle

        _dataTable = ds_ListeParam1.Tables(0)

        '--- Configuration des colonnes de la grille
        Dim _i As Integer
        For _i = 0 To _Columns.GetUpperBound(0)
            _Columns(_i) = New VSDataGridTextBoxColumn(_i)
            ' Each column's CellFormat event is routed to gri_Param1_FormatterCellules;
            ' gri_param1_Deconnecter_Evenements removes these handlers when the form closes.
            AddHandler _Columns(_i).CellFormat, AddressOf gri_Param1_FormatterCellules
        Next

        With gri_Param1
            .CaptionText = g_Local.GetText(IdRes, "_#0505", "Paramètres de l'ERP")
            .TableStyles.Clear()
            .TableStyles.Add(_TableStyle)
            ' Row selection is what Param_importer reads back through the GetSelection_* calls.
            .RowSelectionEnabled = True
        End With

        With _TableStyle
            .GridColumnStyles.AddRange(_Columns)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            ' The style applies only when MappingName matches the bound table's name, and
            ' Param_Charger_Liste_1 later binds a DataView over this same table.
            .MappingName = _dataTable.TableName
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False
        End With

        With _Columns(0)
            .HeaderText = g_Local.GetText(IdRes, "_#0484", "Code ERP")
            .MappingName = "cod_param_erp"
            .Width = 80
        End With
        With _Columns(1)
            .HeaderText = g_Local.GetText(IdRes, "_#0092", "Libellé")
            .MappingName = "lib_param_erp"
            .Width = 132
            .Autosize = True
        End With

        '--- Ajuste la taille en fonction du contenu
        gri_Param1.CalcAutosize()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Init_Grille2
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Function Param_Init_grille_2() As Boolean

        Dim _dataTable As DataTable
        Dim _column As DataColumn
        ' Three columns for ERP code, label and integer id, mapped to column names found at run
        ' time.
        Dim _Columns(2) As VSDataGridTextBoxColumn
        Dim _TableStyle As New DataGridTableStyle

        ' ds_ListeParam2 must already be assigned by the caller, or this line throws.
        _dataTable = ds_ListeParam2.Tables(0)

        '--- Configuration des colonnes de la grille
        Dim _i As Integer
        For _i = 0 To _Columns.GetUpperBound(0)
            _Columns(_i) = New VSDataGridTextBoxColumn(_i)
            AddHandler _Columns(_i).CellFormat, AddressOf gri_Param2_FormatterCellules
        Next

        With gri_Param2
            .CaptionText = g_Local.GetText(IdRes, "_#0506", "Paramètres de %1", "ReflexClient")
            .TableStyles.Clear()
            .TableStyles.Add(_TableStyle)
        End With

        With _TableStyle
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = _dataTable.TableName
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False
        End With

        _ColumnName_Id = ""
        _ColumnName_Cod_ERP = ""
        _ColumnName_Libelle = ""

        ' Name matching is case-insensitive and keeps the first match per prefix. For example,
        ' columns ID_X, cod_erp_x, lib_x and lib_y give id ID_X, code cod_erp_x and label lib_x;
        ' the ElseIf chain lets a column fill at most one role.
        For Each _column In _dataTable.Columns
            If _column.ColumnName.ToLower.StartsWith("id_") Then
                If _ColumnName_Id.Length = 0 Then
                    _ColumnName_Id = _column.ColumnName
                End If

            ElseIf _column.ColumnName.ToLower.StartsWith("cod_erp") Then
                If _ColumnName_Cod_ERP.Length = 0 Then
                    _ColumnName_Cod_ERP = _column.ColumnName
                End If

            ElseIf _column.ColumnName.ToLower.StartsWith("lib_") Then
                If _ColumnName_Libelle.Length = 0 Then
                    _ColumnName_Libelle = _column.ColumnName
                End If

            End If
        Next

        ' All three roles are required; if one is missing the grid is left without column styles
        ' and configuration fails.
        If _ColumnName_Id.Length = 0 Or _ColumnName_Cod_ERP.Length = 0 Or _ColumnName_Libelle.Length = 0 Then
            MsgBox("Internal error : Table not compatible for import facility")
            Return False
        End If

        With _TableStyle
            .GridColumnStyles.AddRange(_Columns)
        End With

        With _Columns(0)
            .MappingName = _ColumnName_Cod_ERP
            .HeaderText = g_Local.GetText(IdRes, "_#0484", "Code ERP")
            .Width = 80
        End With

        With _Columns(1)
            .MappingName = _ColumnName_Libelle
            .HeaderText = g_Local.GetText(IdRes, "_#0092", "Libellé")
            .Width = 132
            .Autosize = True
        End With

        With _Columns(2)
            .MappingName = _ColumnName_Id
            .HeaderText = g_Local.GetText(IdRes, "_#0499", "Identifiant")
            .ColumnType = eTextBoxColumnType.[Integer]
            .Width = 60
        End With

        '--- Ajuste la taille en fonction du contenu
        gri_Param2.CalcAutosize()
        Return True
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    ' grille_FormatterCellules
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub gri_Param1_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        ' Called for each cell painted in the left grid; passes the event args unchanged to the
        ' grid's SetRowBrushes.
        gri_Param1.SetRowBrushes(e)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' grille_FormatterCellules
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub gri_Param2_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Param2.SetRowBrushes(e)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' grille_deconnecter_evenements
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub gri_param1_Deconnecter_Evenements()
        ' Removes the CellFormat handlers added in Param_Init_grille_1, walking only the first
        ' table style, which is the only one that setup adds; any exception is swallowed so
        ' closing is not blocked here.
        Try
            If gri_Param1.TableStyles.Count > 0 Then
                For Each _ColumnStyle As DataGridColumnStyle In gri_Param1.TableStyles(0).GridColumnStyles
                    If TypeOf (_ColumnStyle) Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(_ColumnStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf gri_Param1_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' grille_deconnecter_evenements
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub gri_param2_Deconnecter_Evenements()
        ' Same detaching for the right grid's handlers added in Param_Init_grille_2.
        Try
            If gri_Param2.TableStyles.Count > 0 Then
                For Each _ColumnStyle As DataGridColumnStyle In gri_Param2.TableStyles(0).GridColumnStyles
                    If TypeOf (_ColumnStyle) Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(_ColumnStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf gri_Param2_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Accès à la base "

    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Charger_Liste_1
    ' On charge tous les paramètres de l'ERP
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Function Param_Charger_Liste_1() As Boolean
        Dim _msg As String

        '--- Récupère la description de la base distante
        Dim _dBaseInfo As New claDataBaseInfo
        ' The remote ERP bases are read through _App_Synchro; only the first returned row is used,
        ' and an empty result ends the load with a critical message.
        Dim _bases As dsBase0 = New dsBase0
        _App_Synchro.Fill_Liste_Base_ERP_sync_a_distance(_bases)

        Dim _row As dsBase0.crmx_baseRow
        If _bases.crmx_base.Rows.Count > 0 Then
            _row = _bases.crmx_base.Rows(0)
        Else
            _msg = g_Local.GetText(IdRes, "_#0507", "Import depuis une base ERP")
            MsgBox(g_Local.GetText(IdRes, "_#0508", "Aucune base ERP n'est déclarée pour ce serveur"), MsgBoxStyle.Critical, _msg)
            Return False
        End If

        ' Converts the base row into the connection details used for the admin connection.
        _dBaseInfo = _row.ToDataBaseInfo

        '--- Connexion à l'ERP
        If Not _oBaseERP.Connexion_Admin(_dBaseInfo) Then
            Param_Charger_Liste_1 = False
            Exit Function
        End If

        ' Table support is checked before any data is read; on refusal the connection is
        ' terminated and False is returned.
        If Not _oBaseERP.Test_Table_Importable(_Id_Table_Param) Then
            _msg = g_Local.GetText(IdRes, "_#0507", "Import depuis une base ERP")
            MsgBox(g_Local.GetText(IdRes, "_#0509", "La table '%1' ne peut pas être importé depuis un ERP %2", _Nom_Table_Param, _oBaseERP.Type_Client), MsgBoxStyle.Critical, _msg)
            _oBaseERP.Terminate()
            Return False
        End If

        '--- Récupération de tous les paramètres de l'ERP
        If Not _oBaseERP.Fill_Liste_Param(ds_ListeParam1, _Id_Table_Param) Then
            _msg = g_Local.GetText(IdRes, "_#0507", "Import depuis une base ERP")
            MsgBox(g_Local.GetText(IdRes, "_#0569", "L'import de la table '%1' a échoué :%/%2", _Nom_Table_Param, _oBaseERP.ErrorMsg), MsgBoxStyle.Critical, _msg)
            _oBaseERP.Terminate()
            Return False
        End If

        '-- Initialisation des données de la grille
        dv_ListeParam1 = New DataView()

        'Configuration du dataview
        dv_ListeParam1.Table = ds_ListeParam1.Tables(0)
        ' Sorted by code, so the view indexes used by Param_importer follow code order rather than
        ' load order.
        dv_ListeParam1.Sort = "cod_param_erp"
        gri_Param1.DataSource = dv_ListeParam1

        '-- Renseignement du Titre
        lbl_Nom_Table.Text = _Nom_Table_Param

        ' Title shows the ERP client type reported by the connection, and the label above shows
        ' the table name.
        Me.Text = g_Local.GetText(IdRes, "_#0510", "Importation des paramètres depuis %1", _oBaseERP.Type_Client)

        ' Initialiser l'Id
        _NextId = -1

        '--- Terminate
        _oBaseERP.Terminate()

        ' The connection has been terminated at this point; everything the form needs is held in
        ' ds_ListeParam1.
        Param_Charger_Liste_1 = True
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Charger_Liste_2
    ' On charge tous les éléments de la table de paramètres
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Param_Charger_Liste_2()
        ' Marks rows already in the local table as unchanged, so HasChanges in
        ' Param_Saisie_Enregistrer sees only the rows added by imports.
        ds_ListeParam2.AcceptChanges()

        '-- Initialisation des données de la grille
        dv_ListeParam2 = New DataView()

        'Configuration du dataview
        dv_ListeParam2.Table = ds_ListeParam2.Tables(0)
        ' Sorted on the discovered code column, so this requires Param_Init_grille_2 to have
        ' succeeded.
        dv_ListeParam2.Sort = _ColumnName_Cod_ERP
        gri_Param2.DataSource = dv_ListeParam2

        If ds_ListeParam2.Tables(0).Rows.Count > 0 Then
            gri_Param2.Select(0)
        End If

    End Sub

#End Region

#Region "Traitements "
    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Purger_Liste_1
    ' On supprime de la liste de gauche les éléments qui existent déjà dans la liste de droite
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Param_Purger_Liste_1()

        Dim _row As dsParamERP0.param_erpRow
        Dim _rowref As DataRow

        ' Purge matches on the column found in _ColumnName_Cod_ERP. Local
        ' rows whose code is DBNull are ignored. FindBycod_param_erp looks up by key, so each ERP
        ' code appears at most once on the left.
        For Each _rowref In ds_ListeParam2.Tables(0).Rows
            If Not IsDBNull(_rowref(_ColumnName_Cod_ERP)) Then
                _row = ds_ListeParam1.param_erp.FindBycod_param_erp(CStr(_rowref(_ColumnName_Cod_ERP)))
                If Not _row Is Nothing Then
                    ' Removing the row from the typed table also removes it from dv_ListeParam1,
                    ' so the left grid no longer shows it.
                    ds_ListeParam1.param_erp.Removeparam_erpRow(_row)
                End If
            End If
        Next
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Importer
    ' On importe les lignes sélectionnées
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Param_importer()
        Dim _i As Integer
        '-- L'essentiel du travail se fait sur le dataset, pas d'interface graphique. Tabou !
        Dim _rowref As dsParamERP0.param_erpRow
        Dim _rownew As DataRow

        If gri_Param1.GetSelection_Count = 0 Then
            Exit Sub
        End If

        ' First pass copies every selected row while the left view is untouched, so each index
        ' returned by GetSelection_* still points at the row the user chose.
        _i = gri_Param1.GetSelection_FirstRowIndex()
        While _i > -1

            _rowref = CType(dv_ListeParam1(_i).Row, dsParamERP0.param_erpRow)

            ' The helper adds a row to ds_ListeParam2 using _NextId, and the id the new row
            ' carries drives the next value; for example, a new row with id 5 makes the next
            ' import pass 6.
            _rownew = _App_Generique.Add_Row_Liste_Generique(ds_ListeParam2, _NextId)

            _NextId = CInt(_rownew(_ColumnName_Id) + 1)
            ' Code is copied as is; a null ERP label becomes an empty string rather than DBNull.
            _rownew(_ColumnName_Cod_ERP) = _rowref.cod_param_erp
            If _rowref.Islib_param_erpNull Then
                _rownew(_ColumnName_Libelle) = ""
            Else
                _rownew(_ColumnName_Libelle) = _rowref.lib_param_erp
            End If

            _i = gri_Param1.GetSelection_NextRowIndex(_i)
        End While

        '-- On supprime les lignes une par une
        _i = gri_Param1.GetSelection_LastRowIndex
        ' Second pass deletes from the last selected index backwards, because removing a row
        ' shifts later view indexes down. With rows 1 and 3 selected, deleting 1 first would move
        ' the old row 3 to index 2, and index 3 would then point at the wrong row or be out of
        ' range.
        While _i > -1
            _rowref = CType(dv_ListeParam1(_i).Row, dsParamERP0.param_erpRow)

            ds_ListeParam1.param_erp.Removeparam_erpRow(_rowref)

            _i = gri_Param1.GetSelection_PrevRowIndex(_i)
        End While

        ' Afterwards the first remaining row is selected, or the selection is cleared when the
        ' left list is empty.
        If ds_ListeParam1.Tables(0).Rows.Count > 0 Then
            gri_Param1.Select(0)
        Else
            gri_Param1.UnSelectAllRows()
        End If
    End Sub


    '------------------------------------------------------------------------------------------------------------------------
    ' Param_Saisie_Enregistrer
    ' On enregsitre les données saisies dans la liste
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Public Function Param_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        Dim _msg As String

        '-- Abandonne s'il n'y a aucune modif, ou confirme le traitement
        If CalreVo.Kernel.DatasetTools.HasChanges(ds_ListeParam2) Then
            If p_Confirmer Then
                _msg = g_Local.GetText(IdRes, "_#0507", "Import depuis une base ERP")
                ' Answering No returns True so the form still closes, but _SaisieEnregistree is
                ' not set and the dialog returns Abort.
                If MsgBox(g_Local.GetText(IdRes, "_#0511", "Voulez-vous enregistrer les importations dans la liste : %1 ?", _Nom_Table_Param), MsgBoxStyle.Question + MsgBoxStyle.YesNo, _msg) = MsgBoxResult.No Then
                    Param_Saisie_Enregistrer = True
                    Exit Function
                End If
            End If

            ' Result of the update both decides whether the close proceeds and sets
            ' _SaisieEnregistree, which OnClosing maps to OK.
            Param_Saisie_Enregistrer = _App_Generique.Update_Liste_Generique(ds_ListeParam2)
            _SaisieEnregistree = Param_Saisie_Enregistrer

        Else
            Param_Saisie_Enregistrer = True
            Exit Function

        End If
    End Function

#End Region

#Region " Boutons de la page "


    '------------------------------------------------------------------------------------------------------------------------
    ' gri_Param2_DragDrop
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub gri_Param2_DragDrop(ByVal Source As CalreVo.Controls.VSGridDragEventArgs, ByVal Target As CalreVo.Controls.VSGridDragEventArgs) Handles gri_Param2.DragDrop

        ' A drop carrying no source grid is ignored.
        If Source.Grid Is Nothing Then
            Exit Sub
        End If

        ' Only a drag that started on a cell of the left grid imports anything; the left selection
        ' is cleared afterwards.
        If Source.HitType = DataGrid.HitTestType.Cell AndAlso Source.Grid Is gri_Param1 Then
            Me.Param_importer()
            Source.Grid.UnSelectAllRows()
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' btn_importer_Click
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub btn_Importer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_Importer.Click
        Param_importer()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' btn_importerTout_Click
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub btn_ImporterTout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_ImporterTout.Click

        ' Selects every row of the left view, indexes 0 to Count-1, then runs the normal import;
        ' for example, 4 rows select indexes 0 to 3.
        gri_Param1.SelectRange(0, dv_ListeParam1.Count - 1)
        Param_importer()

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    ' btn_OK_Click
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_OK.Click
        ' Flag tells OnClosing to save without asking for confirmation.
        _Btn_OK_clic = True
        Me.Close()

    End Sub


    '------------------------------------------------------------------------------------------------------------------------
    ' btn_Annuler_Click
    '------------------------------------------------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btn_Annuler.Click
        ' Flag tells OnClosing to discard pending imports and return Abort.
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

#End Region


End Class
