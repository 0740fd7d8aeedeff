Partial Public Class VsCodeLibellePicker
	Inherits UserControl

#Region " Attributes "

#End Region

#Region " Private methods w/ friend access "

	' Joins the requested filter to the permanent one in the picker's grid filter.
	Private Const FilterAndSeparator As String = " AND "

	' Cette méthode est appellée lorsque l'utilisateur clique sur le bouton de choix de code.
	Private Sub ShowPicker()

		Dim v_EvenementDemandeFiltrage As New eventCodeLibelleFiltrage

		' Raised before the _pickerForm check, so it fires even when no dialog is shown.
		RaiseEvent NouveauCodeLibellePicker(Me, EventArgs.Empty)

		If Not _pickerForm Is Nothing Then

			' Demander le filtre.
			RaiseEvent Demande_Filtrage(Me, v_EvenementDemandeFiltrage)

			' Répercuter ce filtre dans le choix code/libelle.
			_pickerForm.FiltreGrille = _baseFilter

			' Si motif fournit
			If v_EvenementDemandeFiltrage.Filtre.Trim.Length > 0 Then
				' Renseigner le motif de recherche 
				_pickerForm.FiltreGrille += FilterAndSeparator & v_EvenementDemandeFiltrage.Filtre
			End If

			' Transmettre la liste de codes si existante.
			_pickerForm.ds_ListeCodes = _dataSet
			_pickerForm.Nom_DataTable = _tableName
			_pickerForm.Nom_Colonne_Code = _codeColumnName
			_pickerForm.Nom_Colonne_Libelle = _labelColumnName
			_pickerForm.Code_Initial = CodeTextBox.Text
			' Options stay hidden unless at least one option or filter is passed below.
			_pickerForm.Options_Visible = False

			' Transmettre la description des options.
			If _codeOptions.Count > 0 Then

				' Rendre visible la fenêtre d'options dans le choix sur recherche.
				_pickerForm.Options_Visible = True

				' Transmettre la liste des options.
				For Each v_ElementAction As CodeEntry In _codeOptions.Values
					_pickerForm.Ajoute_Option( _
					 v_ElementAction.Code, v_ElementAction.FirstText, v_ElementAction.Flag, _
					 v_ElementAction.SecondText, v_ElementAction.ThirdText, _
					 v_ElementAction.FourthText, v_ElementAction.FifthText)
				Next

			End If

			' Transmettre la liste des filtres.
			If _cachedItems.Count > 0 Then

				' Rendre visible la fenêtre d'options dans le choix sur recherche.
				_pickerForm.Options_Visible = True

				' Transmettre la liste des filtres.
				For Each v_ElementFiltrageCodeLibelle As FilterEntry In _cachedItems.Values
					_pickerForm.Ajoute_Filtre_Code_Libelle( _
					 v_ElementFiltrageCodeLibelle.Number, v_ElementFiltrageCodeLibelle.Libelle, _
					 v_ElementFiltrageCodeLibelle.Caption, v_ElementFiltrageCodeLibelle.Prefix, _
					 v_ElementFiltrageCodeLibelle.Suffix, v_ElementFiltrageCodeLibelle.Description, _
					 v_ElementFiltrageCodeLibelle.Hint, v_ElementFiltrageCodeLibelle.Tooltip, _
					 v_ElementFiltrageCodeLibelle.Footer)
				Next

			End If

			' Transmettre le titre dans le KeyFinder.
			_pickerForm.Titre = _titrePicker

			_pickerForm.Formulaire_Configurer()
			' The dialog's Location is in screen coordinates, so the button rectangle is converted
			' from client coordinates first.
			Dim v_ZoneEcran As Rectangle = Me.RectangleToScreen(_rightButtonBounds)

			' Only a picker whose direct base type is Form is right-aligned with the button's
			' right edge. Deeper subclasses keep the button's left edge as X.
			If _pickerForm.GetType().BaseType Is GetType(Form) Then
				v_ZoneEcran.X = v_ZoneEcran.Right - CType(_pickerForm, Form).Width
			End If

			' Places the dialog just below the button.
			v_ZoneEcran.Y = v_ZoneEcran.Bottom

			_pickerForm.Location = v_ZoneEcran.Location

			' Rappatrier les codes dans le filtre.
			_pickerForm.Codes_Filtrer_Liste()

			' Si l'utilisateur sélectionne un code:
			If _pickerForm.ShowDialog(Me.ParentForm) = DialogResult.OK Then
				' Si il y a un code choisi
				If _pickerForm.Code_Choisi.Length > 0 Then
					Dim v_Cancel As Boolean = False
					' Evènement - Avant changement de code
					Dim v_CancelCodeLibelle As New eventCancelCodeLibelle(_pickerForm.Code_Choisi(0), _pickerForm.Libelle_Choisi(0), v_Cancel)
					' A handler can cancel by setting blnCancel. The method then returns before
					' the code text or label is changed.
					RaiseEvent Avant_Changement_Code(Me, v_CancelCodeLibelle)
					' Si la validation est annulée
					If v_CancelCodeLibelle.blnCancel Then : Exit Sub : End If
					' -> Code
					CodeTextBox.Text = _pickerForm.Code_Choisi(0)
					' -> Libellé
					_labelText = _pickerForm.Libelle_Choisi(0)
					' Raffraichi la valeur
					LookupLabel()
					f_Afficher_Valeur()
				End If
			End If

		End If

	End Sub

	' Met à jour la couleur de fond.
	Private Sub UpdateBackColor(ByVal value As Boolean)

		' Nothing changes when _selectionnable is false, so the current BackColor stays.
		If Not _selectionnable Then : Exit Sub : End If

		If value Then
			' Couleur de fond
			BackColor = _hoverBackColor
			_labelUnderLine = False
		ElseIf Not (_codeTextFocused Or _labelTextFocused) Then
			' Couleur de fond
			BackColor = _activeBackColor
			_labelUnderLine = True
		End If

	End Sub

	' Active / Désactive la sélection du contrôle et désélectionne les autres.
	Private Sub UpdateSelection(ByVal value As Boolean)

		' Re-entry guard. Any nested call made while siblings are deselected, or while events are
		' raised, returns at once.
		If _isSelecting Then : Exit Sub : End If

		If Not Parent Is Nothing Then

			_isSelecting = True

			_isSelected = value
			UpdateBackColor(value)

			If _isSelected Then

				For Each v_VsEdit As Control In Parent.Controls
					If v_VsEdit.GetType Is GetType(VsCodeLibellePicker) Then
						' Siblings are matched by exact type and compared by Name. A sibling with
						' the same Name, or a subclass, is not deselected.
						If v_VsEdit.Name <> Name Then
							CType(v_VsEdit, VsCodeLibellePicker).Selectionner = False
						End If
					End If
				Next

				' Selection is raised, and the radio button checked, only when _selectionnable is set.
				' Deselection always unchecks the radio button.
				If _selectionnable Then
					RaiseEvent Selection(Me, New EventArgs)
					SelectRadioButton.Checked = True
				End If
			Else
				SelectRadioButton.Checked = False
			End If

			_isSelecting = False

			Invalidate()
		End If

	End Sub

	' Renvoi une séquence de caractères encadrée et échappée.
	Public Shared Function PrepareString(ByVal p_String As String) As String
		' Wraps the value in single quotes and doubles inner ones, as a DataTable expression reads
		' them, so ab'c becomes 'ab''c'. A Nothing argument throws.
		Return "'" & p_String.Replace("'", "''") & "'"
	End Function

#End Region

#Region " Events "

	' Evènement - Clique sur le bouton de gauche.
	Public Event LeftButtonClick As EventHandler
	' Evènement - Clique sur le bouton de droite.
	Public Event RightButtonClick As EventHandler
	' Evènement - Clique sur le bouton de droite 2.
	Public Event RightButton2Click As RightButton2ClickEventHandler

#End Region

End Class
