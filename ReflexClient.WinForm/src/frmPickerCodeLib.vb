' Modal picker that shows a table of code and label rows with a checkbox column, reading checks
' from a filter expression and writing them back into it. The caller fills the public fields
' (ds_ListeCodes, _DataTableName, _FilterExpression and the selection flags) and then calls
' Formulaire_Configurer, which parses the expression into checks, builds the grid and applies the
' row filter. Grid clicks toggle the "select" column, one row at a time or across a multi-row
' selection. The filter bar and, for the NAF tables, a revision combo narrow the visible view. OK,
' Enter or a double-click rebuild _FilterExpression as include;include<>exclude;exclude, keeping
' entries that contain an operator character as they were.
Option Strict Off
Option Explicit On
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Resource
Imports CalreVo.Properties

Public Class frmPickerCodeLib
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tables(0) must hold "code" and "libelle" columns. Formulaire_Saisie_Charger adds a Boolean
    ''' "select" column to it, so one DataSet can go through Formulaire_Configurer only once.
    ''' </summary>
    Public ds_ListeCodes As DataSet
    ''' <summary>
    ''' Selects the NAF revision handling and is the MappingName of the grid's table style, so it
    ''' should equal the name of ds_ListeCodes.Tables(0).
    ''' </summary>
    Public _DataTableName As String = ""
    Public _FiltreGrille As String = ""
    ''' <summary>
    ''' Input and output: it is read at load to set the checks, and it is overwritten by the save
    ''' functions with the new include/exclude expression.
    ''' </summary>
    Public _FilterExpression As String = ""
    Public _Libelle_Liste As String = ""
    Public _SelectionMultiplePermise As Boolean = False
    ''' <summary>
    ''' When True, rows are matched and saved by their "libelle" value instead of their "code"
    ''' value.
    ''' </summary>
    Public _SelectionLibelle As Boolean = False
    Public _Titre_Colonne_Code As String = ""
    Public _Titre_Colonne_Libelle As String = ""
    Public _Type_Colonne_Code As eTextBoxColumnType = eTextBoxColumnType.Text

    Public _Code_Choisi() As String
    Public _Libelle_Choisi() As String
    Public _Ajouter As Boolean = False

    Private dv_ListeCodes As DataView
    Private _FormulaireCharge As Boolean = False

    Private _ToolTip As ToolTip = New ToolTip()
    ''' <summary>
    ''' Any entry holding one of these characters is a pattern, not a plain code. It never becomes a
    ''' checkbox and is carried over unchanged on save.
    ''' </summary>
    Private _OperateursFiltre() As Char = {"<"c, ">"c, ":"c, "*"c, "%"c}

    ''' <summary>
    ''' Index in ds_ListeCodes.Tables(0).Rows of the last row toggled in single mode. It is -1 until
    ''' the first click.
    ''' </summary>
    Private _CurrentRowSelected As Integer = -1
    Private _CodeOrigine As String = ""

    ''' <summary>
    ''' Include and exclude parts of the incoming _FilterExpression, split at the first "&lt;&gt;".
    ''' They are set only at load, so each save starts again from them.
    ''' </summary>
    Private _Filtre_Inclure_old As String = ""
    Private _Filtre_Exclure_old As String = ""
    ''' <summary>
    ''' True when the load found plain codes in the include part (or had no "&lt;&gt;"), meaning the
    ''' radio buttons started on "include".
    ''' </summary>
    Private _Flag_Chargement_Inclure As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Runs before the caller sets the public fields, so only the tooltip and the texts are
        ' prepared here; the data work waits for Formulaire_Configurer.
        Formulaire_Initialiser()
    End Sub

    Private Sub frmPickerCodeLib_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Removes the CellFormat handlers added in Codes_InitGrille before the form goes away.
        Codes_Deconnecter_Evenements()
    End Sub

    Private Sub Formulaire_Initialiser()

        ' Activation du ToolTips
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        ' Sets _Titre_Colonne_Code and _Titre_Colonne_Libelle, which Codes_InitGrille later reads
        ' as column headers.
        Formulaire_Localiser()
    End Sub
    ''' <summary>
    ''' Entry point the caller must invoke after filling the public fields and before showing the
    ''' form. The order matters: the "select" column is created before the grid maps to it, and the
    ''' view exists before the first filter is applied.
    ''' </summary>
    Public Sub Formulaire_Configurer()

        ' Mise à jour de la position du formulaire
        Dim WorkingArea As Rectangle = Screen.GetWorkingArea(Me.Location)
        ' Moves the form left or up so that it ends inside the working area of the screen that
        ' contains its top-left corner.
        If Me.Left + Me.Width > WorkingArea.Right Then
            Me.Left = WorkingArea.Right - Me.Width
        End If
        If Me.Top + Me.Height > WorkingArea.Bottom Then
            Me.Top = WorkingArea.Bottom - Me.Height
        End If

        ' Libellé du formulaire
        lbl_Titre.Text = g_Local.GetText(Asy.IdRes, "_#0646", "Liste des valeurs de : %1", {_Libelle_Liste})

        ' Traitement des languettes ou comboBox contextualisées
        Select Case _DataTableName

            Case "crmp_naf", "crmp_naf_division"

                Pan_Filtre.Visible = True
                ' Setting the combo's SelectedIndex here raises SelectedIndexChanged, but that
                ' handler does nothing until _FormulaireCharge is True, because dv_ListeCodes does
                ' not exist yet.
                Naf_Charger_ComboBox_Revision()

            Case Else

                Pan_Filtre.Visible = False
        End Select

        ' Récupération de la liste des valeurs de la lib des filtres
        Formulaire_Saisie_Charger()

        Codes_InitGrille()
        Codes_Charger_Liste()

        ' Positionne le fenetre
        gri_ListeCodes.CalcAutosize()

        ' First filter pass, combining _FiltreGrille, the NAF revision clause and the filter bar.
        Codes_Filtrer_Liste()
        btn_Actualiser.Visible = _SelectionMultiplePermise
        btn_ToutCocher.Visible = _SelectionMultiplePermise

        ' Both arrays start empty on each configuration.
        ReDim _Code_Choisi(-1)
        ReDim _Libelle_Choisi(-1)

        ' From here on, the combo and the "check all" button are allowed to act on the view.
        _FormulaireCharge = True
    End Sub
   
    Private Sub Formulaire_Localiser()

        Me.Text = ""

        _Titre_Colonne_Code = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
        _Titre_Colonne_Libelle = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
        btn_ToutCocher.Text = g_Local.GetText(Asy.IdRes, "_#1611", "Tout cocher")
        btn_Actualiser.Text = g_Local.GetText(Asy.IdRes, "_#0821", "Actualiser la sélection")
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0822", "Finir la sélection")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")

        rad_Inclure.Text = g_Local.GetText(Asy.IdRes, "_#0672", "Egal à") & " :"
        rad_Exclure.Text = g_Local.GetText(Asy.IdRes, "_#0673", "Différent de") & " :"

    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' DialogResult Abort closes a modal form, as the Close button does.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If

    End Sub
#Region "Module Codes"
    ''' <summary>
    ''' Builds one table style with three columns: the "select" checkbox, "code" and "libelle". Each
    ''' column raises CellFormat to Codes_FormatterCellules so rows are painted by the grid's row
    ''' brushes.
    ''' </summary>
    Private Sub Codes_InitGrille()

        ' static options
        Dim ts___Codes As New DataGridTableStyle

        ' Declaration des colonnes
        Dim tx___Codes_Avion(2) As VSDataGridTextBoxColumn
        For i As Integer = 0 To 2
            tx___Codes_Avion(i) = New VSDataGridTextBoxColumn(i)
            AddHandler tx___Codes_Avion(i).CellFormat, AddressOf Codes_FormatterCellules
        Next

        With gri_ListeCodes
            .CaptionText = ""
            .CaptionVisible = False
            ' Row selection is enabled only in multi-select mode, which is what lets
            ' gri_ListeCodes_LeftClick copy one check state across several rows.
            .RowSelectionEnabled = _SelectionMultiplePermise
            .TableStyles.Add(ts___Codes)
            With ts___Codes
                .GridColumnStyles.AddRange(tx___Codes_Avion)
                .GridLineColor = Color.White
                .GridLineStyle = DataGridLineStyle.None
                .HeaderBackColor = Color.Gold
                .HeaderForeColor = SystemColors.ControlText
                ' The style is applied only when this name matches the bound table's name.
                .MappingName = _DataTableName
                .ReadOnly = True
                .RowHeadersVisible = False
                .AllowSorting = True
                With tx___Codes_Avion(0)
                    .HeaderText = ""
                    .MappingName = "select"
                    .ReadOnly = True
                    .Width = 40
                    .ColumnType = eTextBoxColumnType.[Boolean]
                    .FilterVisible = False
                End With
                With tx___Codes_Avion(1)
                    .HeaderText = _Titre_Colonne_Code
                    .MappingName = "code"
                    .ReadOnly = True
                    'Compte tenu du fait que l'on peut utiliser des codes numériques ex:lib837 (N3),
                    'ou même des codes à longueur non fixe, il est préférable de laisser
                    'Reflex déterminer le type de la colonne.
                    'Le cas possible pour cette affectation est de choisir dans la grille un code dont
                    'la longueur est 0 alors que le type a été déterminé Nombre entier, il y a une exception de
                    'transformation qui intervient quelque part.
                    .ColumnType = _Type_Colonne_Code
                    .ZeroValue = eTextBoxZero.ZeroYesHide
                    .Width = 30
                    .MinWidth = 30
                    ' The code column grows to fit its content but never past half the grid width,
                    ' which leaves room for the label column.
                    .MaxWidth = gri_ListeCodes.Width \ 2
                    .AutoSizeToContent = True
                End With
                With tx___Codes_Avion(2)
                    .HeaderText = _Titre_Colonne_Libelle
                    .MappingName = "libelle"
                    .ReadOnly = True
                    .Autosize = True
                    ' Typing in the label column's filter box matches labels that start with the
                    ' text.
                    .DefaultOperator = eFilterTextBoxOperator.StartsWith
                End With
            End With
        End With
    End Sub
    Private Sub Codes_Deconnecter_Evenements()

        ' Déconnecter les événements
        Try
            ' The grid holds the single style added by Codes_InitGrille. Any error here is
            ' swallowed so that closing still proceeds.
            If gri_ListeCodes.TableStyles.Count > 0 Then
                For Each gcs As DataGridColumnStyle In gri_ListeCodes.TableStyles(0).GridColumnStyles
                    If TypeOf gcs Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(gcs, VSDataGridTextBoxColumn).CellFormat, AddressOf Codes_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Binds the grid to a fresh DataView over Tables(0) and hands the grid to the filter bar,
    ''' whose BuildFilter sets up its filter fields from the grid.
    ''' </summary>
    Private Sub Codes_Charger_Liste()

        ' Update the data grid
        dv_ListeCodes = New DataView
        dv_ListeCodes.Table = ds_ListeCodes.Tables(0)
        gri_ListeCodes.DataSource = dv_ListeCodes
        gri_ListeCodes.DataMember = ""

        ' Assigner la grille au filtre
        grf_ListeCodes.DataGrid = gri_ListeCodes
        grf_ListeCodes.KeySensitive = True

        ' Mise à jour du filtre
        grf_ListeCodes.BuildFilter()

    End Sub
    ''' <summary>
    ''' Checks only the rows visible through the current RowFilter; rows that are filtered out keep
    ''' their state.
    ''' </summary>
    Private Sub Codes_Cocher_Liste()
        For Each drw___Grille As DataRowView In dv_ListeCodes
            drw___Grille.Row("select") = True
        Next
    End Sub
    Private Sub Codes_FormatterCellules( _
            ByVal sender As Object, _
            ByVal e As VSFormatCellEventArgs)

        gri_ListeCodes.SetRowBrushes(e)
    End Sub
    Private Sub Codes_Click_HeaderColumnLeftClick( _
           ByVal sender As Object, _
           ByVal e As VSCellPositionEventArgs) Handles gri_ListeCodes.ColumnHeaderLeftClick

        ' Clicking the checkbox header turns sorting off so it does not reorder rows; any other
        ' header turns it back on.
        If e.Column = 0 Then
            gri_ListeCodes.TableStyles(0).AllowSorting = False
        Else
            gri_ListeCodes.TableStyles(0).AllowSorting = True
        End If
    End Sub
    Private Sub gri_ListeCodes_DoubleClick( _
           ByVal sender As Object, _
           ByVal e As VSCellPositionEventArgs) Handles gri_ListeCodes.DoubleClick

        ' A double-click on the checkbox column is ignored, so that quick toggling does not close
        ' the dialog. On other columns it acts as OK.
        If e.Column > 0 Then
            btn_OK_Click(sender, New System.EventArgs)
        End If
    End Sub
    Private Sub gri_ListeCodes_LeftClick( _
            ByVal sender As Object, _
            ByVal e As VSCellPositionEventArgs) Handles gri_ListeCodes.LeftClick

        Dim i_Index As Integer
        Dim drw_Liste As DataRow
        Dim flag_Select As Boolean
        Dim flag_First As Boolean

        ' Nothing happens on an empty (DBNull) cell or when the grid has no current row.
        If Not IsDBNull(gri_ListeCodes.Item(e.Row, e.Column)) AndAlso gri_ListeCodes.CurrentRowIndex <> -1 Then

            ' Tip Tol
            If e.Column > 0 Then
                ' Shows the full clicked value, useful when the label column is too narrow.
                _ToolTip.SetToolTip(gri_ListeCodes, gri_ListeCodes.Item(e.Row, e.Column))
            End If

            ' First bascule
            If _SelectionMultiplePermise AndAlso gri_ListeCodes.GetSelection_Count > 1 Then

                ' Anchor choice: when the first selected row lies above the current row, the
                ' selection grew downward and the first row is the model. Otherwise the walk
                ' starts from the last row and goes upward.
                If gri_ListeCodes.GetSelection_FirstRowIndex < gri_ListeCodes.CurrentRowIndex Then

                    ' Put others the same value as the firt of them
                    i_Index = gri_ListeCodes.GetSelection_FirstRowIndex
                    flag_First = True
                    While i_Index > -1

                        drw_Liste = dv_ListeCodes(i_Index).Row
                        If flag_First Then
                            flag_Select = drw_Liste("select")
                            flag_First = False
                        Else
                            drw_Liste("select") = flag_Select
                        End If

                        i_Index = gri_ListeCodes.GetSelection_NextRowIndex(i_Index)
                    End While

                Else

                    ' Put others the same value as the firt of them
                    i_Index = gri_ListeCodes.GetSelection_LastRowIndex
                    flag_First = True
                    While i_Index > -1

                        drw_Liste = dv_ListeCodes(i_Index).Row
                        If flag_First Then
                            flag_Select = drw_Liste("select")
                            flag_First = False
                        Else
                            drw_Liste("select") = flag_Select
                        End If

                        i_Index = gri_ListeCodes.GetSelection_PrevRowIndex(i_Index)
                    End While

                End If

                ' Datarow
            Else
                ' Single mode clears the previous check before toggling, so at most one row stays
                ' checked.
                If Not _SelectionMultiplePermise Then

                    ' Trace: if row R is checked and recorded, and R is clicked again, it is first
                    ' cleared and then toggled back to True, so it stays checked.
                    If _CurrentRowSelected > -1 Then
                        drw_Liste = ds_ListeCodes.Tables(0).Rows(_CurrentRowSelected)
                        drw_Liste("select") = False
                    Else

                        ' Ne devrait jamais intervenir
                        For Each drw_Liste In ds_ListeCodes.Tables(0).Rows
                            If CBool(drw_Liste("select")) Then
                                drw_Liste("select") = False
                            End If
                        Next
                    End If
                End If

                ' CurrentRowIndex is a position in the filtered view, so the row is fetched
                ' through dv_ListeCodes. Its table index is stored instead, which stays valid when
                ' the filter changes.
                drw_Liste = dv_ListeCodes(gri_ListeCodes.CurrentRowIndex).Row
                drw_Liste("select") = Not drw_Liste("select")
                ' This is a position in the table, not in the filtered view.
                _CurrentRowSelected = ds_ListeCodes.Tables(0).Rows.IndexOf(drw_Liste)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Enter saves and closes the same way the OK button does.
    ''' </summary>
    Private Sub gri_ListeCodes_KeyDown( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeCodes.KeyDown

        ' on lance le bouto du ok
        If e.KeyCode = Keys.Enter Then
            btn_OK_Click(sender, New System.EventArgs)
        End If

    End Sub
    ''' <summary>
    ''' Raised by the filter bar whenever its criteria change.
    ''' </summary>
    Private Sub grf_ListeCodes_FilterChanged() Handles grf_ListeCodes.FilterChanged
        Codes_Filtrer_Liste()
    End Sub
    Private Sub Codes_Filtrer_Liste()
        Dim S_FiltreFinal As String
        Dim S_FiltreBase As String

        S_FiltreFinal = _FiltreGrille

        ' For the NAF tables, the revision picked in the combo is ANDed to the caller's base
        ' filter.
        Select Case _DataTableName

            Case "crmp_naf", "crmp_naf_division"
                SqlTools.addAnd(S_FiltreFinal, Naf_Construire_Filtre_Revision)
        End Select

        ' Kept apart so the catch below can fall back to it without the filter bar part.
        S_FiltreBase = S_FiltreFinal

        ' Selection indices refer to view positions, which change with the new filter, so the
        ' selection is cleared first.
        gri_ListeCodes.UnSelectAllRows()

        ' A filter bar expression that is flagged as a syntax error is never added.
        If Not grf_ListeCodes.SyntaxError Then
            SqlTools.addAnd(S_FiltreFinal, grf_ListeCodes.Filter)
        End If

        Try
            dv_ListeCodes.RowFilter = S_FiltreFinal
        Catch
            ' If the combined expression is rejected, the filter bar part is dropped and
            ' _FiltreGrille and the revision clause are kept.
            dv_ListeCodes.RowFilter = S_FiltreBase
        End Try

        ' Clearing the sort puts the view back in table order after each filter change.
        dv_ListeCodes.Sort = ""

        If dv_ListeCodes.Count > 0 Then
            ' Puts the grid on the first visible row so that Enter or OK have a current row.
            gri_ListeCodes.Select(0)
        End If
    End Sub
#End Region
#Region "Saisie"
    ''' <summary>
    ''' Parses _FilterExpression into radio state and initial checks, and adds the "select" column.
    ''' Example: "A;B*&lt;&gt;C;D" splits at position 4 into include "A;B*" and exclude "C;D". A has
    ''' no operator and is checked, B* is a pattern and is skipped, and since a plain include code
    ''' exists, rad_Inclure is chosen and C and D are not checked.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()

        ' Load the row filter value
        Dim i_Filter_Pos As Integer = -1
        Dim s_Code As String
        Dim as_Code() As String
        Dim al_SelectedCodes As New ArrayList()

        _Filtre_Inclure_old = ""
        _Filtre_Exclure_old = ""

        ' Initialisation de la gestion des radio-boutons
        ' Détermination de la valeur de présence des deux opérateurs possibles
        ' Requiert l'utilisation pour la recherche du texte de l'opérateur et non
        ' de l'index de la valeur de l'opérateur.

        ' Definition des Filtres anciens
        i_Filter_Pos = _FilterExpression.IndexOf("<>")

        If i_Filter_Pos > -1 Then

            ' Sauvegarde des filtres
            If i_Filter_Pos > 0 Then
                _Filtre_Inclure_old = _FilterExpression.Substring(0, i_Filter_Pos)
            End If

            ' A trailing "<>" leaves the exclude part empty; a leading one leaves the include part
            ' empty.
            If i_Filter_Pos + 2 < _FilterExpression.Length Then
                _Filtre_Exclure_old = _FilterExpression.Substring(i_Filter_Pos + 2)
            End If
            ' Traitement z_Filtre_Exclure_old
            _Filtre_Exclure_old = _Filtre_Exclure_old.Replace("<>", ";")

            ' Lancement des tests si exclus ou inclus
            Dim Flag_ValeurEgale As Boolean = False

            If _Filtre_Inclure_old.Length > 0 Then

                as_Code = _Filtre_Inclure_old.Split(";"c)
                For i_Boucle As Integer = 0 To as_Code.GetUpperBound(0)

                    ' Virer les caractères spéciaux ( >,<,*,:)
                    If as_Code(i_Boucle).IndexOfAny(_OperateursFiltre) = -1 Then
                        al_SelectedCodes.Add(as_Code(i_Boucle))
                        Flag_ValeurEgale = True
                    End If

                Next

            End If

            ' Include wins whenever it holds at least one plain code. The exclude part supplies
            ' the checks only when include has none, for example "<>X;Y" checks X and Y and
            ' selects rad_Exclure.
            If Flag_ValeurEgale Then
                rad_Inclure.Checked = True
                _Flag_Chargement_Inclure = True
            Else

                If _Filtre_Exclure_old.Length > 0 Then
                    as_Code = _Filtre_Exclure_old.Split(";"c)
                    For i_Boucle As Integer = 0 To as_Code.GetUpperBound(0)

                        ' Virer les caractères spéciaux ( >,<,*,:)
                        If as_Code(i_Boucle).IndexOfAny(_OperateursFiltre) = -1 Then
                            al_SelectedCodes.Add(as_Code(i_Boucle))
                        End If

                    Next

                End If

                rad_Exclure.Checked = True
                _Flag_Chargement_Inclure = False
            End If

        Else

            ' Without "<>", the whole expression is an include list, and an empty expression gives
            ' no checks with rad_Inclure selected.
            _Filtre_Inclure_old = _FilterExpression

            If _Filtre_Inclure_old.Length > 0 Then

                as_Code = _Filtre_Inclure_old.Split(";"c)
                For i_Boucle As Integer = 0 To as_Code.GetUpperBound(0)

                    ' Virer les caractères spéciaux ( >,<,*,:)
                    If as_Code(i_Boucle).IndexOfAny(_OperateursFiltre) = -1 Then
                        al_SelectedCodes.Add(as_Code(i_Boucle))
                    End If

                Next

            End If

            rad_Inclure.Checked = True
            _Flag_Chargement_Inclure = True
        End If


        ds_ListeCodes.Tables(0).Columns.Add("select", Type.GetType("System.Boolean"))

        For Each drw_Liste As DataRow In ds_ListeCodes.Tables(0).Rows

            If _SelectionLibelle Then
                s_Code = drw_Liste("libelle")
            Else
                s_Code = drw_Liste("code")
            End If


            ' Matching uses the trimmed row value against the split entries as they are, so an
            ' entry with surrounding spaces matches no row.
            drw_Liste("select") = al_SelectedCodes.Contains(s_Code.Trim)

        Next

    End Sub
    ''' <summary>
    ''' Dispatches on the selection mode. Both branches return True, so the callers' DialogResult is
    ''' always set.
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer() As Boolean

        If _SelectionMultiplePermise Then
            Return Saisie_Enregistrer_Multiple()
        Else
            Return Saisie_Enregistrer_Simple()
        End If

    End Function
    ''' <summary>
    ''' Writes the first checked row in table order, prefixed with "&lt;&gt;" when rad_Exclure is
    ''' set. With no row checked, the result is "" or "&lt;&gt;". Pattern entries from the old
    ''' expression are not kept here.
    ''' </summary>
    Private Function Saisie_Enregistrer_Simple() As Boolean

        Dim s_Code As String
        Dim s_Filtre_New As String = ""

        ' Création du filtre final
        Dim al_SelectedCodes As New ArrayList
        If rad_Exclure.Checked Then
            s_Filtre_New = "<>"
        End If

        For Each drw_Liste As DataRow In ds_ListeCodes.Tables(0).Rows
            If CBool(drw_Liste("select")) Then
                If _SelectionLibelle Then
                    s_Code = drw_Liste("libelle")
                Else
                    s_Code = drw_Liste("code")
                End If

                s_Filtre_New &= s_Code.Trim
                Exit For

            End If
        Next

        _FilterExpression = s_Filtre_New

        Return True

    End Function
    ''' <summary>
    ''' Rebuilds the expression from three sources: operator entries kept from the old include and
    ''' exclude parts, the checked rows assigned to the side picked by the radio buttons, and, in
    ''' one case below, the old plain excludes.
    ''' </summary>
    Private Function Saisie_Enregistrer_Multiple() As Boolean

        Dim s_Code As String
        Dim s_Filtre_new As String = ""
        Dim as_Codes() As String
        Dim al_Filtre_Inclure As New ArrayList
        Dim al_Filtre_Exclure As New ArrayList
        Dim s_Separator As Boolean = True

        If _Filtre_Inclure_old.Length > 0 Then
            as_Codes = _Filtre_Inclure_old.Split(";"c)

            For i_Boucle As Integer = 0 To as_Codes.GetUpperBound(0)
                If as_Codes(i_Boucle).IndexOfAny(_OperateursFiltre) > -1 Then
                    al_Filtre_Inclure.Add(as_Codes(i_Boucle))
                End If
            Next

        End If

        If _Filtre_Exclure_old.Length > 0 Then
            as_Codes = _Filtre_Exclure_old.Split(";"c)

            For i_Boucle As Integer = 0 To as_Codes.GetUpperBound(0)
                If as_Codes(i_Boucle).IndexOfAny(_OperateursFiltre) > -1 Then
                    al_Filtre_Exclure.Add(as_Codes(i_Boucle))
                End If
            Next

        End If
        ' Création du filtre final
        Dim drw_Liste As DataRow

        ' Checked rows are added in table order, after the kept pattern entries of their side.
        For Each drw_Liste In ds_ListeCodes.Tables(0).Rows
            If CBool(drw_Liste("select")) Then
                If _SelectionLibelle Then
                    s_Code = drw_Liste("libelle")
                Else
                    s_Code = drw_Liste("code")
                End If

                If rad_Inclure.Checked Then
                    al_Filtre_Inclure.Add(s_Code)
                Else
                    al_Filtre_Exclure.Add(s_Code)
                End If

            End If
        Next

        ' When the form loaded in include mode and is still there, the old plain exclude codes
        ' were never shown as checks, so they are copied back as they were. Example: loaded from
        ' "A;B*<>C;D" with A and E checked, the result is "B*;A;E<>C;D".
        If _Flag_Chargement_Inclure AndAlso rad_Inclure.Checked AndAlso _Filtre_Exclure_old.Length > 0 Then

            as_Codes = _Filtre_Exclure_old.Split(";"c)

            For i_Boucle As Integer = 0 To as_Codes.GetUpperBound(0)
                If as_Codes(i_Boucle).IndexOfAny(_OperateursFiltre) = -1 Then
                    al_Filtre_Exclure.Add(as_Codes(i_Boucle))
                End If
            Next

        End If

        ' Sauvegarde des filtres Codes Inclus
        s_Filtre_new = ""
        s_Separator = True

        For Each s_Code In al_Filtre_Inclure
            If s_Separator Then
                s_Filtre_new &= s_Code.Trim
                s_Separator = False
            Else
                s_Filtre_new &= ";" & s_Code.Trim
            End If
        Next

        ' Sauvegarde des filtres types des Codes Exclus
        If al_Filtre_Exclure.Count > 0 Then
            s_Filtre_new &= "<>"
            s_Separator = True

            For Each s_Code In al_Filtre_Exclure
                If s_Separator Then
                    s_Filtre_new &= s_Code.Trim
                    s_Separator = False
                Else
                    s_Filtre_new &= ";" & s_Code.Trim
                End If
            Next

        End If

        _FilterExpression = s_Filtre_new

        Return True
    End Function
#End Region
#Region "Naf filtre zone"
    ''' <summary>
    ''' Item order matters: Naf_Construire_Filtre_Revision turns index 0 into revision 1 and index 1
    ''' into revision 2. The default index 1 shows revision 2.
    ''' </summary>
    Private Sub Naf_Charger_ComboBox_Revision()

        cbo_Filtre.LabelText = g_Local.GetText(Asy.IdRes, "_#0674", "Révision de codification NAF") & " :"

        With cbo_Filtre

            .Items.Clear()
            .Items.Add(g_Local.GetText(Asy.IdRes, "_#0675", "Révision") & "  1  " & "(--> 2007)")
            .Items.Add(g_Local.GetText(Asy.IdRes, "_#0675", "Révision") & "  2  " & "(2008 -->)")
            .SelectedIndex = 1

        End With

    End Sub
    Private Function Naf_Construire_Filtre_Revision() As String

        ' With no item selected, no revision clause is added.
        If cbo_Filtre.SelectedIndex = -1 Then
            Return ""
        End If

        Return "revision=" & CStr(cbo_Filtre.SelectedIndex + 1)

    End Function
#End Region
#Region "Boutons et options"
    Private Sub btn_ToutCocher_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ToutCocher.Click
        ' Ignored until Formulaire_Configurer has created the view.
        If _FormulaireCharge Then
            Codes_Cocher_Liste()
        End If
    End Sub
    Private Sub btn_OK_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles btn_OK.Click

        ' On a modal form, setting DialogResult to OK closes it; the caller then reads
        ' _FilterExpression.
        If Formulaire_Saisie_Enregistrer() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub
    ''' <summary>
    ''' Rewrites _FilterExpression without closing the form and raises _Ajouter so the caller can
    ''' tell an update was requested.
    ''' </summary>
    Private Sub btn_Ajouter_Click( _
               ByVal sender As Object, _
               ByVal e As System.EventArgs) Handles btn_Actualiser.Click

        _Ajouter = True
        Formulaire_Saisie_Enregistrer()

    End Sub
    Private Sub btn_Annuler_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()

    End Sub
    Private Sub cbo_Filtre_SelectedIndexChanged( _
           ByVal sender As Object, _
           ByVal e As System.EventArgs) Handles cbo_Filtre.SelectedIndexChanged

        ' Skips the change raised while the combo is filled during configuration, before
        ' dv_ListeCodes exists.
        If _FormulaireCharge Then
            Codes_Filtrer_Liste()
        End If

    End Sub
#End Region

End Class
