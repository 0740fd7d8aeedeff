' Partial form code that sets up the list's filter boxes, opens value pickers for them and turns
' their contents and the filter checkboxes into SQL conditions, along with sort, print and export
' helpers. A filter box is first configured from its column definition in _dt_ChampRef. Pickers
' then let the user choose a value and request a recalculation. The Filtres_Construire_SQL_*
' methods mark each used field as Required and route every condition to either the database filter
' or the DataSet filter through the Switch_Add_Filter_* methods. The sort helpers must agree on
' which combos count, so that every ORDER BY column has been required first.
Imports System.Data
Imports ReflexClient.Common.dsListeConfig
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel

Partial Public Class frmListe
    Inherits System.Windows.Forms.Form

#Region "Filtres"

    ''' <summary>
    ''' Configures filter box p_Index from the column definition keyed by p_FieldName. When the
    ''' field is unknown, the box is left untouched, and a warning is shown only if a filter value
    ''' was actually being restored.
    ''' </summary>
    Private Sub Filtres_Remplir_TextBox(ByVal p_Index As Integer, ByVal p_FieldName As String, ByVal p_New_Filter As String)
        ' Rows.Find searches on the table's primary key, so this returns Nothing rather than
        ' throwing when the field is not defined.
        Dim oRow As dtListeChampRow = DirectCast(_dt_ChampRef.Rows.Find(p_FieldName), dtListeChampRow)
        If oRow IsNot Nothing Then
            ' Every property is first reset to a default, so settings left over from a field the
            ' box showed earlier do not survive; the computed values below then overwrite some of
            ' the defaults.
            With _tab_txt_Filtre(p_Index)
                '__Contient le nom de colonne de la source de données
                .Tag = p_FieldName
                '__Format
                .ColumnType = CalreVo.Controls.eFilterTextBoxColumnType.[String]
                .LabelText = "" '__Libellé associé à la colonne
                .BoxText = "" '__valeur du filtre
                .SQLDateFormat = "" '__Conversion SQL de la saisie de type Date
                .LbtnVisible = True '__Lien pour l'ouverture d'un formulaire externe
                ' Stays False for any style not handled by the Select Case below.
                .RbtnVisible = False '__Lien de retour consolidé
                .Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
                .MinValue = Integer.MinValue
                .MaxValue = Integer.MaxValue
                .ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
                .SQL_True = oRow.SQLTrue
                .SQL_False = oRow.SQLFalse

                '__Format du filtre : résultat des calculs
                .ColumnType = Convert_IdStyle_to_FilterColumnType(oRow.id_Style)
                ' ColumnType must be final before the value is written at the end, because
                ' Filtres_Remplir_FilterTextBox_Valeur chooses its conversion from it.
                .ColumnCast = oRow.ColumnCast

                '__Libellé associé à la colonne
                .LabelText = oRow.LongName

                '__Lien de retour consolidé
                Select Case oRow.id_Style
                    ' Date, date-time and boolean boxes always get the return link; code styles
                    ' get it only when a join table exists; every other style keeps the False set
                    ' above.
                    Case eSchemaStyleChampListe.Date_heure, eSchemaStyleChampListe.Date, eSchemaStyleChampListe.Boolean
                        .RbtnVisible = True
                    Case eSchemaStyleChampListe.Code_generique, eSchemaStyleChampListe.Code_libelle
                        .RbtnVisible = Not String.IsNullOrEmpty(oRow.JoinTable)
                End Select

                '__valeur du filtre
                Filtres_Remplir_FilterTextBox_Valeur(p_Index, p_New_Filter)
            End With
        Else
            ' The ignored filter is reported only when there was one, so an empty slot for an
            ' undefined field passes silently.
            If p_New_Filter.Length > 0 Then
                Dim MsgBoxTitre As String = _oLocal.GetText(Asy.IdRes, "_#0942", "Ouverture d'une liste")
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0945", "La donnée '%1'%/n'est pas définie sur votre poste.%/Un filtre de sélection sur cette donnée a été ignoré.", Switch_Get_Libelle_Champ(p_FieldName)), MsgBoxStyle.Exclamation, MsgBoxTitre)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a stored filter value into the box, converting it according to the ColumnType already
    ''' set on that box.
    ''' </summary>
    Private Sub Filtres_Remplir_FilterTextBox_Valeur(ByVal p_Index As Integer, ByVal p_New_Filter As String)
        With _tab_txt_Filtre(p_Index)
            If .ColumnType = CalreVo.Controls.eFilterTextBoxColumnType.[Integer] Then
                ' Integer filters drop every '#', so "#12" becomes "12".
                .BoxText = p_New_Filter.Replace("#", "")
            ' Stored booleans "0" and "1" become the localized NON and OUI, which are the same
            ' texts the boolean picker offers as codes; any other text is copied as it is.
            ElseIf .ColumnType = CalreVo.Controls.eFilterTextBoxColumnType.boolean Then
                If p_New_Filter = "0" Then
                    .BoxText = _oLocal.GetText(Asy.IdRes, "_#0946", "NON")
                ElseIf p_New_Filter = "1" Then
                    .BoxText = _oLocal.GetText(Asy.IdRes, "_#0819", "OUI")
                Else
                    .BoxText = p_New_Filter
                End If
            Else
                .BoxText = p_New_Filter
            End If
        End With
    End Sub

    ''' <summary>
    ''' Opens the picker that suits the box's field style. Date styles get the calendar; code and
    ''' boolean styles get the generic picker, after any sub-filter it needs has been computed. Any
    ''' other style, an empty Tag or an unknown field does nothing.
    ''' </summary>
    Private Sub Filtres_Ouvrir_Picker_Valeur(ByVal p_IndexFiltre As Integer)
        Dim oChampRef As dtListeChampRow
        Dim oChampRelation As dtListeChampRow
        Dim ChampRelationLongName As String
        Dim filtre_picker As String = ""
        Dim MsgBoxTitre As String
        Dim isRelationFound As Boolean = False
        Dim DataTableJoinName As String = ""

        If Not String.IsNullOrEmpty(_tab_txt_Filtre(p_IndexFiltre).Tag) Then
            '__Champ adressé par la demande
            oChampRef = _dt_ChampRef.FindByFieldName(_tab_txt_Filtre(p_IndexFiltre).Tag.ToString)
            If oChampRef IsNot Nothing Then
                ' Boolean fields have no join table, so the name "boolean" stands in and lets them
                ' pass the non-empty test below.
                If oChampRef.id_Style = eSchemaStyleChampListe.Boolean Then
                    DataTableJoinName = "boolean"
                Else
                    DataTableJoinName = oChampRef.JoinTable
                End If
                Select Case oChampRef.id_Style
                    Case eSchemaStyleChampListe.Date, eSchemaStyleChampListe.Date_heure
                        Filtres_Ouvrir_Picker_Date(p_IndexFiltre)
                    Case eSchemaStyleChampListe.Code_libelle, eSchemaStyleChampListe.Boolean, eSchemaStyleChampListe.Code_generique
                        ' A code field without a join table opens no picker.
                        If Not String.IsNullOrEmpty(DataTableJoinName) Then
                            '__Calcul du sous-filtre s'il y en a un
                            If DataTableJoinName = "crmk_generique" Then
                                ' Generic codes are narrowed to the field's own generic type.
                                filtre_picker = "typ_generique='" + oChampRef.Typ_Generique + "'"
                            Else
                                ' A field that depends on a parent can only be picked once the
                                ' parent's value is known: the parent must sit in a filter box, be
                                ' filled in, and hold a single value.
                                If Not String.IsNullOrEmpty(oChampRef.CodParent) Then
                                    'On recherche le champ parent
                                    oChampRelation = _dt_ChampRef.FindByFieldName(oChampRef.CodParent)
                                    If Not oChampRelation Is Nothing Then
                                        ChampRelationLongName = oChampRelation.LongName
                                    Else
                                        ' Falls back to the raw parent field name for the message
                                        ' when the parent has no definition.
                                        ChampRelationLongName = oChampRef.CodParent
                                    End If

                                    'Recherche une valeur unique dans les filtres de liste
                                    Dim i As Integer
                                    ' The bound is inclusive, so _tab_txt_Filtre needs
                                    ' _ctMaxFiltre + 1 entries; only the first box bound to the
                                    ' parent is examined, because of Exit For.
                                    For i = 0 To _ctMaxFiltre
                                        If Not String.IsNullOrEmpty(_tab_txt_Filtre(i).Tag) Then
                                            If _tab_txt_Filtre(i).Tag.ToString = oChampRef.CodParent Then
                                                If String.IsNullOrEmpty(_tab_txt_Filtre(i).BoxText) Then
                                                    'Champ zone de filtre A REMPLIR
                                                    MsgBoxTitre = Me.Text
                                                    MsgBox(_oLocal.GetText(Asy.IdRes, "_#0702", "'%1' doit être renseigné.", ChampRelationLongName), MsgBoxStyle.Critical, MsgBoxTitre)
                                                    Exit Sub
                                                End If
                                                If Not _tab_txt_Filtre(i).ContainsUniqueValue Then
                                                    'La zone  doit être unique
                                                    MsgBoxTitre = Me.Text
                                                    MsgBox(_oLocal.GetText(Asy.IdRes, "_#0647", "'%1' doit être une valeur unique.", ChampRelationLongName), MsgBoxStyle.Critical, MsgBoxTitre)
                                                    Exit Sub
                                                End If
                                                ' The parent's value is escaped and quoted by
                                                ' SqlTools.PrepareString before it goes into the
                                                ' sub-filter, giving JoinParent=<quoted value>.
                                                filtre_picker = oChampRef.JoinParent + "=" + SqlTools.PrepareString(_tab_txt_Filtre(i).BoxText, True)
                                                isRelationFound = True
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    'Aucun champ n'est rempli
                                    If Not isRelationFound Then
                                        'Champ zone de filtre A ACTIVER
                                        MsgBoxTitre = Me.Text
                                        ' Reached when no filter box is bound to the parent field
                                        ' at all.
                                        MsgBox(_oLocal.GetText(Asy.IdRes, "_#0703", "'%1' doit être sélectionné dans un des filtres.", ChampRelationLongName), MsgBoxStyle.Critical, MsgBoxTitre)
                                        Exit Sub
                                    End If
                                End If
                            End If

                            '__Activation du composant de sélection
                            Switch_Ouvrir_Picker_Generique(_tab_txt_Filtre(p_IndexFiltre), oChampRef, filtre_picker)
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the code/label picker for one filter box, copies the resulting expression back into
    ''' the box and requests a recalculation. It does nothing until _FormulaireCharge is set.
    ''' </summary>
    Private Sub Filtres_Ouvrir_Picker_Generique(ByVal p_TextBox As CalreVo.Controls.VSFilterTextBox, ByVal p_ChampRef As dtListeChampRow, ByVal p_filtre_picker As String)
        If _FormulaireCharge Then
            Dim oPicker As frmPickerCodeLib = New frmPickerCodeLib

            '__Etape 1a: lecture des codes-libellés possibles
            If p_ChampRef.id_Style = eSchemaStyleChampListe.Boolean Then
                ' ds is ByRef and receives a property, so VB writes the new DataSet back into
                ' oPicker.ds_ListeCodes after the call.
                Call Filtres_Remplir_Liste_CodeLibelle_Boolean(ds:=oPicker.ds_ListeCodes)
                oPicker._DataTableName = "boolean"
                oPicker._SelectionMultiplePermise = False
                oPicker._SelectionLibelle = False
            Else
                ' When the read fails, the picker is disposed before returning and the message
                ' appends _Msg_Erreur.
                If Not Switch_Fill_Picker_Generique(ds:=oPicker.ds_ListeCodes, p_ChampRef:=p_ChampRef, p_Filtre:=p_filtre_picker) Then
                    Call oPicker.Dispose()
                    Call MsgBox(_oLocal.GetText(Asy.IdRes, "_#0833", "Echec de la lecture des données : ") + Environment.NewLine + _Msg_Erreur, MsgBoxStyle.Critical, p_TextBox.LabelText)
                    '__Ressources: Echec de la lecture des données : 
                    Exit Sub
                End If
                oPicker._DataTableName = p_ChampRef.JoinTable
                oPicker._SelectionMultiplePermise = True
                ' Labels are selectable only for fields whose names start with neither "cod" nor
                ' "id" and that are not cube-table fields: "lib_ville" qualifies if it is not a
                ' cube field, "cod_pays" does not. The prefix tests are case-sensitive.
                oPicker._SelectionLibelle = (Not p_ChampRef.FieldName.StartsWith("cod")) AndAlso _
                                                (Not p_ChampRef.FieldName.StartsWith("id")) AndAlso _
                                                (Not p_ChampRef.IsCubeTableField)
            End If

            '__Etape 1b : recopie du filtre adressé et du libellé du filtre
            oPicker._FilterExpression = p_TextBox.BoxText
            ' The picker starts from the box's current expression, so it can show what is already
            ' selected.
            oPicker._Libelle_Liste = p_TextBox.LabelText
            ' "id" and "meta_" fields label the code column as an identifier, but only "id" fields
            ' also make it an Integer column.
            If p_ChampRef.FieldName.StartsWith("id") OrElse p_ChampRef.FieldName.StartsWith("meta_") Then
                oPicker._Titre_Colonne_Code = _oLocal.GetText(Asy.IdRes, "_#0499", "Identifiant")
            End If
            If p_ChampRef.FieldName.StartsWith("id") Then
                oPicker._Type_Colonne_Code = CalreVo.Controls.eTextBoxColumnType.[Integer]
            End If

            '__Etape 2: ouverture du composant de sélection
            Dim rctBox As Drawing.Rectangle = p_TextBox.RectangleToScreen(p_TextBox.ClientRectangle)
            ' Puts the dialog's corner Width − 16 pixels right of the box's on-screen client
            ' origin; a 200-pixel box gives an offset of 184.
            rctBox.X += (p_TextBox.Width - 16)
            oPicker.Location = rctBox.Location
            oPicker.Formulaire_Configurer()
            ' An OK result reruns the selection before the expression is copied back.
            If oPicker.ShowDialog() = DialogResult.OK Then
                'La liste a été recalculée
                Call [Select](True, True)
            End If

            '__Etape 3: Remontée du résultat de la sélection
            p_TextBox.BoxText = oPicker._FilterExpression
            ' The expression is read back before Dispose, for OK and cancel alike; on cancel the
            ' box gets whatever _FilterExpression holds, which started as the box's own text.
            Call oPicker.Dispose()

            '__Etape 3: recalcul de la clause WHERE 
            Call Formulaire_Demande_Recalcul()
        End If
    End Sub

    ''' <summary>
    ''' Shows the advanced filter dialog configured with this form. Whatever the dialog returns, the
    ''' filter is then recalculated and the form laid out again.
    ''' </summary>
    Private Sub Filtres_Ouvir_Fenetre_FiltreAvance()
        '__Ouverture et configuration de la fenêtre de FiltreAvance
        Dim oAF As frmDialogFiltreAvance
        oAF = New frmDialogFiltreAvance
        oAF.Formulaire_Configurer(Me)
        oAF.ShowDialog()
        oAF.Dispose()

        '__Recalcul le filtre
        Call Formulaire_Demande_Recalcul()
        Call Formulaire_Agencer()
    End Sub

    '___________________________________________________________________________
    'Remplissage des données
    Private Sub Filtres_Remplir_Liste_CodeLibelle_Boolean(ByRef ds As DataSet)
        ' Builds a fresh one-table DataSet with code and libelle columns, replacing whatever the
        ' caller passed in.
        ds = New DataSet
        ds.Tables.Add("boolean")
        ds.Tables(0).Columns.Add("code")
        ds.Tables(0).Columns.Add("libelle")

        Dim oRow As DataRow
        oRow = ds.Tables(0).NewRow
        ' For OUI and NON the code equals the localized label, so a picked value reads the same as
        ' the text Filtres_Remplir_FilterTextBox_Valeur shows for "1" and "0".
        oRow.Item("code") = _oLocal.GetText(Asy.IdRes, "_#0819", "OUI")
        oRow.Item("libelle") = _oLocal.GetText(Asy.IdRes, "_#0819", "OUI")
        ds.Tables(0).Rows.Add(oRow)

        oRow = ds.Tables(0).NewRow
        oRow.Item("code") = _oLocal.GetText(Asy.IdRes, "_#0946", "NON")
        oRow.Item("libelle") = _oLocal.GetText(Asy.IdRes, "_#0946", "NON")
        ds.Tables(0).Rows.Add(oRow)

        oRow = ds.Tables(0).NewRow
        ' The third row has a single space as its code and the "indifférent" label.
        oRow.Item("code") = " "
        oRow.Item("libelle") = _oLocal.GetText(Asy.IdRes, "_#0851", "indifférent")
        ds.Tables(0).Rows.Add(oRow)
    End Sub

    ''' <summary>
    ''' Opens a calendar next to the filter box and writes the chosen date into it, then requests a
    ''' recalculation; a cancelled calendar changes nothing.
    ''' </summary>
    Private Sub Filtres_Ouvrir_Picker_Date(ByVal p_IndexFiltre As Integer)
        Dim oCalendar As New CalreVo.Controls.VSPickerCalendar
        Dim oChoix As String = ""
        Dim rctBox As Drawing.Rectangle

        With oCalendar
            .ButtonsVisible = False
            .ShowWeekNumbers = True
            rctBox = _tab_txt_Filtre(p_IndexFiltre).RectangleToScreen(_tab_txt_Filtre(p_IndexFiltre).ClientRectangle)
            rctBox.X += (_tab_txt_Filtre(p_IndexFiltre).Width - 16)
            .Location = rctBox.Location
            ' An empty box, or text that Date.Parse rejects under the current culture, starts the
            ' calendar on the base's working date.
            If _tab_txt_Filtre(p_IndexFiltre).Text.Length = 0 Then
                .CurrentDate = _oBaseCliente.UserBaseSettings.Date_jour_base
            Else
                Try
                    .CurrentDate = Date.Parse(_tab_txt_Filtre(p_IndexFiltre).Text)
                Catch ex As Exception
                    .CurrentDate = _oBaseCliente.UserBaseSettings.Date_jour_base
                End Try
            End If

            If .ShowModal = DialogResult.OK Then
                ' Text ending in ":" is kept as a prefix: "abc:" becomes "abc:" followed by the
                ' date as CStr renders it.
                If _tab_txt_Filtre(p_IndexFiltre).Text.EndsWith(":") Then
                    '__Filtres spéciaux
                    oChoix = _tab_txt_Filtre(p_IndexFiltre).Text + CStr(.CurrentDate)
                Else
                    oChoix = CStr(.CurrentDate)
                End If
            End If
            ' The calendar is disposed only after CurrentDate has been read.
            .Dispose()
        End With

        ' oChoix is still empty when the calendar was cancelled, which skips the update and the
        ' recalculation.
        If oChoix.Length > 0 Then
            _tab_txt_Filtre(p_IndexFiltre).BoxText = oChoix
            ' Places the caret after the inserted text.
            _tab_txt_Filtre(p_IndexFiltre).SelectionStart = oChoix.Length
            Call Formulaire_Demande_Recalcul()
        End If
    End Sub

#End Region

#Region "SQL.Filtres"

    ''' <summary>
    ''' Turns every filter box that is bound, filled in and backed by a known field into a
    ''' condition. It stops with False at the first box whose filter cannot be built, and conditions
    ''' already added by earlier boxes remain in place.
    ''' </summary>
    Private Function Filtres_Construire_SQL_Criteres_avances() As Boolean
        Dim oColonneRef As dtListeChampRow


        'Seulement les filtres fields
        For i As Integer = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(_tab_txt_Filtre(i).Tag) Then
                If Not String.IsNullOrEmpty(_tab_txt_Filtre(i).BoxText) Then
                    oColonneRef = _dt_ChampRef.FindByFieldName(_tab_txt_Filtre(i).Tag.ToString)

                    If oColonneRef IsNot Nothing Then
                        ' A field with an Operat goes to the calculated-column filter; all others
                        ' become direct SQL or DataSet conditions.
                        If Not String.IsNullOrEmpty(oColonneRef.Operat) Then
                            If Filtres_Construire_SQL_TextBox_Calcule(p_FilterTextBox:=_tab_txt_Filtre(i), _
                                                                      p_ChampRef:=oColonneRef) = False Then
                                Return False
                            End If
                        Else
                            'Exploitable directemement
                            If Filtres_Construire_SQL_TextBox(p_FilterTextBox:=_tab_txt_Filtre(i), _
                                                              p_ChampRef:=oColonneRef) = False Then
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Also True when no box contributed anything.
        Return True
    End Function

    ''' <summary>
    ''' Builds a DataSet-engine filter on the field name itself and ANDs it into
    ''' _Filtre_ColCalculees; it returns False when the box cannot parse its text.
    ''' </summary>
    Private Function Filtres_Construire_SQL_TextBox_Calcule(ByVal p_FilterTextBox As CalreVo.Controls.VSFilterTextBox, _
                                                            ByVal p_ChampRef As dtListeChampRow) As Boolean

        ' Required makes the field part of the query even though it is only filtered on.
        p_ChampRef.Required = True

        '__Critère de recherche dans l'objet : TypeCube (Moins) et critère calculé (Plusieurs) 
        p_FilterTextBox.ColumnName = p_ChampRef.FieldName
        p_FilterTextBox.ColumnType = Convert_IdStyle_to_FilterColumnType(p_ChampRef.id_Style)
        ' This switches the box's engine to DataSet, and the box keeps that setting afterwards.
        p_FilterTextBox.Engine = CalreVo.Controls.eFilterTextBoxEngine.DataSet
        p_FilterTextBox.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.StartsWith
        If p_FilterTextBox.BuildFilter Then
            SqlTools.addAnd(_Filtre_ColCalculees, p_FilterTextBox.Filter)
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the condition for one box, remaps its column names, and sends it to the database or
    ''' DataSet filter according to the box's engine. It returns False only when BuildFilter fails.
    ''' </summary>
    Private Function Filtres_Construire_SQL_TextBox(ByVal p_FilterTextBox As CalreVo.Controls.VSFilterTextBox, _
                                                    ByVal p_ChampRef As dtListeChampRow) As Boolean
        Dim condition As String

        p_ChampRef.Required = True

        '__Critère de recherche dans l'objet : TypeCube (Moins) et critère calculé (Plusieurs) 
        Call Filtres_Construire_SQL_Colonne_CUBE(p_FilterTextBox:=p_FilterTextBox, p_ChampRef:=p_ChampRef)

        p_FilterTextBox.ColumnType = Convert_IdStyle_to_FilterColumnType(p_ChampRef.id_Style)

        p_FilterTextBox.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.StartsWith

        ' "n_a" in any letter case means IS NULL, and "<>n_a" ignoring spaces (for example "<>
        ' N_A") means IS NOT NULL. Both bypass BuildFilter and use the field's own TableAlias, so
        ' alias "so" and column "lib_x" give "so.lib_x IS NULL".
        If p_FilterTextBox.BoxText.ToLower = "n_a" Then
            '__ajout des clauses N_A (Is NULL)
            If p_ChampRef.TableAlias.Length > 0 Then
                condition = p_ChampRef.TableAlias & "." & p_FilterTextBox.ColumnName & " IS NULL"
            Else
                condition = p_FilterTextBox.ColumnName & " IS NULL"
            End If
        ElseIf p_FilterTextBox.BoxText.ToLower.Replace(" ", "") = "<>n_a" Then
            '__ajout des clauses <> N_A (Is not NULL)
            If p_ChampRef.TableAlias.Length > 0 Then
                condition = p_ChampRef.TableAlias & "." & p_FilterTextBox.ColumnName & " IS NOT NULL"
            Else
                condition = p_FilterTextBox.ColumnName & " IS NOT NULL"
            End If
        Else
            If p_FilterTextBox.BuildFilter Then
                condition = p_FilterTextBox.Filter
            Else
                Return False
            End If
        End If

        ' A plain text replace, so every occurrence of the field name in the condition becomes the
        ' query column name.
        If Not String.IsNullOrEmpty(p_ChampRef.ColumnName) Then
            '__Champ de requête
            condition = condition.Replace(p_ChampRef.FieldName, p_ChampRef.ColumnName)
        End If

        ' Only a column written with the "cub." prefix is swapped for the parenthesized
        ' sub-select.
        If Not String.IsNullOrEmpty(p_ChampRef.SQLSelect) Then
            '__Champ calculé sous forme de SELECT (lookup)
            condition = condition.Replace("cub." & p_FilterTextBox.ColumnName, "(" & p_ChampRef.SQLSelect & ")")
        End If

        ' The engine is not set in this method; it keeps the value already on the box, which is
        ' SQLServer after Filtres_Remplir_TextBox and DataSet after the calculated path.
        If p_FilterTextBox.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer Then
            'Critère BASE
            Call Switch_Add_Filter_DataBase(condition)
        Else
            'Critère Client
            Call Switch_Add_Filter_DataSet(condition)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Decides which physical column and table alias a filter box targets. Special field names
    ''' return early with a fixed mapping; the rest are resolved from the column definition, and an
    ''' alias is assigned only for the SQLServer engine.
    ''' </summary>
    Private Sub Filtres_Construire_SQL_Colonne_CUBE(ByVal p_FilterTextBox As CalreVo.Controls.VSFilterTextBox, _
                                                    ByVal p_ChampRef As dtListeChampRow)

        ' Both are cleared first, so a non-SQLServer box that matches no special case ends with an
        ' empty alias.
        p_FilterTextBox.ColumnName = ""
        p_FilterTextBox.TableAlias = ""

        '__Traitement des champs spéciaux 
        '__Recherche sur la colonne du Departement
        If p_ChampRef.FieldName.ToLower.Contains("code_departement") Then
            p_FilterTextBox.ColumnName = "code_departement"
            p_FilterTextBox.TableAlias = p_ChampRef.TableAlias
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("lib_departement") Then
            p_FilterTextBox.ColumnName = "lib_departement"
            p_FilterTextBox.TableAlias = p_ChampRef.TableAlias
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("code_region") Then
            p_FilterTextBox.ColumnName = "code_region"
            p_FilterTextBox.TableAlias = p_ChampRef.TableAlias
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("lib_region") Then
            p_FilterTextBox.ColumnName = "lib_region"
            p_FilterTextBox.TableAlias = p_ChampRef.TableAlias
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("cod_naf_division") Then
            p_FilterTextBox.ColumnName = "cod_naf_division"
            p_FilterTextBox.TableAlias = "t18"
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("lib_naf_division") Then
            p_FilterTextBox.ColumnName = "lib_naf_division"
            p_FilterTextBox.TableAlias = "t19"
            Exit Sub
        ElseIf _Contexte_TypeCube = eTypeCube.NAF_420 AndAlso p_ChampRef.FieldName.ToLower.Contains("cod_naf") Then
            p_FilterTextBox.ColumnName = "cod_naf"
            p_FilterTextBox.TableAlias = "t18"
            Exit Sub
        ElseIf _Contexte_TypeCube = eTypeCube.NAF_420 AndAlso p_ChampRef.FieldName.ToLower.Contains("lib_naf") Then
            p_FilterTextBox.ColumnName = "lib_naf"
            p_FilterTextBox.TableAlias = "t18"
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("id_produit_serv_") Then
            p_FilterTextBox.ColumnName = "id_produit_serv"
            ' The alias suffix is whatever follows the last underscore, so "id_produit_serv_3"
            ' targets column id_produit_serv of alias "mp3".
            p_FilterTextBox.TableAlias = "mp" & p_ChampRef.FieldName.Substring(p_ChampRef.FieldName.LastIndexOf("_") + 1)
            Exit Sub
        ElseIf p_ChampRef.FieldName.ToLower.Contains("id_niv_interet_") Then
            p_FilterTextBox.ColumnName = "id_niv_interet"
            p_FilterTextBox.TableAlias = "mp" & p_ChampRef.FieldName.Substring(p_ChampRef.FieldName.LastIndexOf("_") + 1)
            Exit Sub
        ElseIf p_ChampRef.IsCubeTableField Then
            ' Cube fields filter on CodColumn when it is set, otherwise on the field itself.
            If Not String.IsNullOrEmpty(p_ChampRef.CodColumn.Trim) Then
                p_FilterTextBox.ColumnName = p_ChampRef.CodColumn
            Else
                p_FilterTextBox.ColumnName = p_ChampRef.FieldName
            End If
        Else
            ' Joined fields filter on the label column: "lib" plus everything from the first
            ' underscore, so "cod_pays" becomes "lib_pays".
            If Not String.IsNullOrEmpty(p_ChampRef.JoinColumn.Trim) Then
                p_FilterTextBox.ColumnName = "lib" & p_ChampRef.JoinColumn.Substring(p_ChampRef.JoinColumn.IndexOf("_"))
            Else
                p_FilterTextBox.ColumnName = "lib" & p_ChampRef.FieldName.Substring(p_ChampRef.FieldName.IndexOf("_"))
            End If
        End If

        ' Early returns skip this block, so special cases keep the alias they assigned themselves.
        If p_FilterTextBox.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer Then
            If Not String.IsNullOrEmpty(p_ChampRef.TableAlias) Then
                p_FilterTextBox.TableAlias = p_ChampRef.TableAlias
            Else
                ' Without an explicit alias, cube fields use the list's main table alias and
                ' joined fields get none.
                If p_ChampRef.IsCubeTableField Then
                    p_FilterTextBox.TableAlias = _Alias_Table
                Else
                    p_FilterTextBox.TableAlias = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the relation-type checkboxes as database conditions on so.id_type_relation (suspects 1
    ''' up to competitors 6), plus the "without company" box for contact lists.
    ''' </summary>
    Private Sub Filtres_Construire_SQL_TypeRelation()
        Dim filtre_checked As String = ""
        Dim filtre_accumule As String = ""

        'Type de relation
        SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Suspects.Checked, "so.id_type_relation", 1)
        SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Prospects.Checked, "so.id_type_relation", 2)
        SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Clients.Checked, "so.id_type_relation", 3)
        SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Fournisseurs.Checked, "so.id_type_relation", 4)
        SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Partenaires.Checked, "so.id_type_relation", 5)
        SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Concurrents.Checked, "so.id_type_relation", 6)

        'Attachements
        If _Contexte_TableListe = eSchemaTable.Contact Then
            ' Only contact lists get this test, which compares co.id_societe with 0.
            SqlTools.addCheckedFilter(filtre_accumule, filtre_checked, chk_Sans_Societe.Checked, "co.id_societe", 0)
        End If

        ' Both accumulated strings are handed to the database filter.
        Switch_Add_Filter_DataBase(filtre_accumule)
        Switch_Add_Filter_DataBase(filtre_checked)
    End Sub

    ''' <summary>
    ''' Each checked contact-role box ANDs one flag = 1 test; with none checked, an empty string is
    ''' passed on.
    ''' </summary>
    Private Sub Filtres_Construire_SQL_Contacts()
        Dim filtre_accumule As String = ""

        If chk_FiltreContact_Decideurs.Checked Then SqlTools.addAnd(filtre_accumule, "co.decideur=1")
        If chk_FiltreContact_Signataires.Checked Then SqlTools.addAnd(filtre_accumule, "co.signataire=1")
        If chk_FiltreContact_Principal.Checked Then SqlTools.addAnd(filtre_accumule, "co.principal=1")
        If chk_FiltreContact_Principal_Etablis.Checked Then SqlTools.addAnd(filtre_accumule, "co.principal_etablis=1")

        Switch_Add_Filter_DataBase(filtre_accumule)
    End Sub

    ''' <summary>
    ''' Builds the opportunity filters from the priority boxes, the closed flag, two date ranges,
    ''' the minimum stage and the minimum probability.
    ''' </summary>
    Private Sub Filtres_Construire_SQL_Opportunites()
        Dim filtre_accumule As String = ""
        Dim filtre_checked As String = ""
        Dim filtre_du_ET_au_OU As String = ""
        ' The opportunity columns are read through the "cub" prefix.
        Dim tblOppSer As String = "cub" 'Dans le cas d'une jointure, _Alias_Table
        Dim tblOpport As String = "t8"
        Dim tblEtape As String = "t33s"

        '__Construction du filtre "is_checked"
        SqlTools.addCheckedFilter(filtre_du_ET_au_OU, filtre_checked, chk_FiltreOpport_Bas.Checked, tblOppSer & ".id_priorite", 0)
        SqlTools.addCheckedFilter(filtre_du_ET_au_OU, filtre_checked, chk_FiltreOpport_Normal.Checked, tblOppSer & ".id_priorite", 1)
        SqlTools.addCheckedFilter(filtre_du_ET_au_OU, filtre_checked, chk_FiltreOpport_Haut.Checked, tblOppSer & ".id_priorite", 2)
        ' Both strings produced by addCheckedFilter are ANDed into the final filter.
        SqlTools.addAnd(filtre_accumule, filtre_du_ET_au_OU)
        SqlTools.addAnd(filtre_accumule, filtre_checked)

        '__Construction du filtre
        If chk_FiltreOpport_Cloture.Checked Then SqlTools.addAnd(filtre_accumule, tblOppSer & ".id_etat_opport = 0")
        ' Date ranges go straight to the database filter through
        ' Filtres_Construire_SQL_Plage_Dates, not into filtre_accumule.
        Filtres_Construire_SQL_Plage_Dates(tblOppSer & ".date_creation", dat_Opport_Creation_Du, dat_Opport_Creation_Au)
        Filtres_Construire_SQL_Plage_Dates(tblOpport & ".date_sign_prevue", dat_Opport_Signature_Du, dat_Opport_Signature_Au)
        ' Index 0 of the stage combo means no restriction; any other choice keeps stages whose
        ' num_ordre is at least the selected value.
        If cbo_Opport_Etape.SelectedIndex > 0 Then SqlTools.addAnd(filtre_accumule, tblEtape & ".num_ordre >= " & cbo_Opport_Etape.SelectedValueMember.ToString)
        ' The slider is rounded down to a multiple of 5 by integer division: 37 gives "probabilite
        ' >= 35", and 3 gives ">= 0".
        If trk_Opport_Probabilite.Value > 0 Then SqlTools.addAnd(filtre_accumule, tblOpport & ".probabilite >= " & ((trk_Opport_Probabilite.Value \ 5) * 5).ToString)

        '__Ajoute le filtre staique à la liste deroule
        Switch_Add_Filter_DataBase(filtre_accumule)
    End Sub

    ''' <summary>
    ''' Adds a date-range condition for one column from two optional date boxes; with both empty, an
    ''' empty string is passed.
    ''' </summary>
    Private Sub Filtres_Construire_SQL_Plage_Dates(ByVal p_ColumnName As String, _
                                                   ByVal p_DateBox1 As CalreVo.Controls.VSDateTimeBox, _
                                                   ByVal p_DateBox2 As CalreVo.Controls.VSDateTimeBox)
        Dim filtre_accumule As String = ""

        '__Construction du filtre
        If Not p_DateBox1.IsNullDate AndAlso Not p_DateBox2.IsNullDate Then
            filtre_accumule = p_ColumnName & " >= " & CalreVo.Kernel.DateTimeTools.DateToSQLServer(p_DateBox1.BoxDate)
            ' The end bound is exclusive on the following day, so every time during the end day D
            ' still matches "< D+1".
            SqlTools.addAnd(filtre_accumule, p_ColumnName & " < " & CalreVo.Kernel.DateTimeTools.DateToSQLServer(p_DateBox2.BoxDate.AddDays(1)))
        ElseIf Not p_DateBox1.IsNullDate Then
            filtre_accumule = p_ColumnName & " >= " & CalreVo.Kernel.DateTimeTools.DateToSQLServer(p_DateBox1.BoxDate)
        ElseIf Not p_DateBox2.IsNullDate Then
            filtre_accumule = p_ColumnName & " < " & CalreVo.Kernel.DateTimeTools.DateToSQLServer(p_DateBox2.BoxDate.AddDays(1))
        End If

        '__Ajoute le filtre staique à la liste deroule
        Switch_Add_Filter_DataBase(filtre_accumule)
    End Sub

#End Region

#Region "Options"

    ''' <summary>
    ''' The direction panel of the first sort is always enabled; the second and third are enabled
    ''' only when a column is chosen, since index 0 means none.
    ''' </summary>
    Private Sub Options_Agencer_Sort(ByVal p_IndexSort As Integer)

        Select Case p_IndexSort
            Case 0
                pan_SortSens0.Enabled = True
            Case 1
                pan_SortSens1.Enabled = cbo_sort1.SelectedIndex > 0
            Case 2
                pan_SortSens2.Enabled = cbo_sort2.SelectedIndex > 0
        End Select
    End Sub

    ''' <summary>
    ''' Page-break choice and subtotal printing can be used only while page breaks are on.
    ''' </summary>
    Private Sub Options_Agencer_Impression()
        cbo_PageBreak.Enabled = chk_PageBreak.Checked
        chk_BreakSumPrinted.Enabled = chk_PageBreak.Checked
    End Sub

    ''' <summary>
    ''' Marks every column used for sorting or page breaks as required. It must test the same
    ''' condition as Options_Construire_SQL_Sort, so that each column in the ORDER BY list is
    ''' loaded.
    ''' </summary>
    Private Sub Options_Require_SQL_Sort()
        For i As Integer = 0 To _tab_cbo_Sort.GetUpperBound(0)
            ' The first sort combo always counts, even at index 0, so its value is always
            ' required.
            If _tab_cbo_Sort(i).SelectedIndex > 0 Or i = 0 Then
                'Requiert le champ pour le tri
                _dt_ChampRef.RequireField(_tab_cbo_Sort(i).SelectedValueMember)
            End If
        Next
        ' Any page-break selection, including index 0, requires its field.
        If cbo_PageBreak.SelectedIndex > -1 Then
            'Requiert le champ pour la rupture
            _dt_ChampRef.RequireField(cbo_PageBreak.SelectedValueMember)
        End If
    End Sub

    ''' <summary>
    ''' Returns the comma-separated column list without the ORDER BY keyword: first sort "nom"
    ''' descending then "ville" ascending give "nom DESC  , ville".
    ''' </summary>
    Private Function Options_Construire_SQL_Sort() As String
        Dim filtre_accumule As String = ""

        For i As Integer = 0 To _tab_cbo_Sort.GetUpperBound(0)
            If _tab_cbo_Sort(i).SelectedIndex > 0 Or i = 0 Then
                If filtre_accumule.Length > 0 Then filtre_accumule += " , "
                filtre_accumule &= _tab_cbo_Sort(i).SelectedValueMember
                If _tab_rad_SortDesc(i).Checked Then filtre_accumule = filtre_accumule & " DESC "
            End If
        Next
        Return filtre_accumule
    End Function

#End Region

#Region "Grille"

    ''' <summary>
    ''' Closes the export drop-down, records the chosen export type, runs either the spreadsheet
    ''' export or the file export, and then updates the export controls for that type and menu item.
    ''' </summary>
    Private Sub Grille_Exporter(ByVal p_Id_Export As dicTypeExportFichier.eTypeExportFichier, p_Item As ToolStripItem)

        btn_ts_Actions_Export.HideDropDown()

        _dicTypeExportFichier.Select(p_Id_Export)
        If p_Id_Export = dicTypeExportFichier.eTypeExportFichier.Tableur Then Call Grille_Exporter_Tableur() Else Call Grille_Exporter_Fichier()

        Call Formulaire_Agencer_Export(p_Id_Export, p_Item)

    End Sub

#End Region

End Class
