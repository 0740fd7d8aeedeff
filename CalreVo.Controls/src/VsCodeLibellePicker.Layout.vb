Imports System.Windows.Forms
Imports System.Drawing
Imports System.Resources
Imports System.Text.RegularExpressions

Partial Public Class VsCodeLibellePicker
	Inherits UserControl

#Region " Champs privés "

#End Region

	''' <summary>
	''' The popup is anchored to the button's screen rectangle, not to ownerBounds. The right and
	''' bottom of the working area of the screen holding the button act as the limits. With the button at 900,700, a
	''' 200x150 popup and a 1024x768 area, 1100 &gt; 1024 gives X = 824, and 850 &gt; 768 gives
	''' Y = 618.
	''' </summary>
	Private Function CalculatePopupLocation(ByVal popupSize As Size, ByVal ownerBounds As Rectangle) As Point

		' Déclaration des variables
		Dim workingArea As Rectangle
		Dim popupLocation As Point
		Dim screenBounds As Rectangle = Me.RectangleToScreen(_buttonBounds)

		' Récupération des dimensions de l'écran
		workingArea = Screen.FromRectangle(screenBounds).WorkingArea
		popupLocation = New Point()

		' Prise en compte de la position horizontale
		If screenBounds.Left + popupSize.Width <= workingArea.Right Then
			popupLocation.X = screenBounds.Left
		Else
			popupLocation.X = workingArea.Right - popupSize.Width
		End If

		' Prise en compte de la position verticale
		If screenBounds.Top + popupSize.Height > workingArea.Bottom Then
			popupLocation.Y = workingArea.Bottom - popupSize.Height
		Else
			popupLocation.Y = screenBounds.Top
		End If

		Return popupLocation

	End Function

	Private Sub UpdateScaleFactors()

		' Non autorisé
		If Not _isSelectable Then
			_scaleX = 1.0F
			_scaleY = 1.0F
			Return
		End If

		' Non valide
		If Me.ParentForm Is Nothing OrElse Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
			_scaleX = 1.0F
			_scaleY = 1.0F
			Return
		End If

		' The Font baseline is a 6x13 character cell, so CurrentAutoScaleDimensions of 7x15
		' give 1.167 and 1.154. The Dpi baseline is 96, so 120 DPI gives 1.25.
		Select Case Me.ParentForm.AutoScaleMode
			Case System.Windows.Forms.AutoScaleMode.Font
				' Se baser sur la taille des polices
				_scaleX = Me.ParentForm.CurrentAutoScaleDimensions.Width / 6.0F
				_scaleY = Me.ParentForm.CurrentAutoScaleDimensions.Height / 13.0F
			Case System.Windows.Forms.AutoScaleMode.Dpi
				'  Se baser sur les DPI
				_scaleX = Me.ParentForm.CurrentAutoScaleDimensions.Width / 96.0F
				_scaleY = Me.ParentForm.CurrentAutoScaleDimensions.Height / 96.0F
			Case Else
				_scaleX = 1.0F
				_scaleY = 1.0F
		End Select

	End Sub

	Private Sub LoadImages()

		' Déclaration des variables
		Dim resourceIcon As Icon = Nothing
		' One ResourceManager is created at most once per call and shared by the three
		' lookups.
		Dim resources As ResourceManager = Nothing

		' Image de gauche
		If _imageVisible Then
			If _imageNormal Is Nothing Then
				resources = New ResourceManager(StringTable.cmj(36421), Me.GetType().Assembly)
				' A missing resource gives Nothing and leaves no left image. A resource of
				' another type makes CType throw.
				resourceIcon = CType(resources.GetObject(StringTable.cmj(36393)), Icon)
				If resourceIcon Is Nothing Then
					_imageNormal = Nothing
				Else
					_imageNormal = resourceIcon.ToBitmap()
				End If
			End If
		Else
			_imageNormal = Nothing
		End If

		' Image du bouton
		If _isDirty OrElse (_isEditable AndAlso _isAutoFill) Then
			If _disabledImage Is Nothing Then
				If resources Is Nothing Then
					resources = New ResourceManager(StringTable.cmj(36421), Me.GetType().Assembly)
				End If
				_disabledImage = CType(resources.GetObject(StringTable.cmj(36410)), Image)
			End If
		Else
			_disabledImage = Nothing
		End If

		' Icône
		If _isChecked Then
			If _iconImage Is Nothing Then
				If resources Is Nothing Then
					resources = New ResourceManager(StringTable.cmj(36421), Me.GetType().Assembly)
				End If
				_iconImage = CType(resources.GetObject(StringTable.cmj(36403)), Image)
			End If
		Else
			_iconImage = Nothing
		End If

		_dirty = True

	End Sub

	''' <summary>
	''' Reserved width comes from _buttonBounds and _clientBounds as left by the last
	''' LayoutButtonRects. That method in turn reads the CodeTextBox.Width set here, so the two
	''' must run in a consistent order or the label box and buttons will overlap.
	''' </summary>
	Private Sub LayoutControls()

		' Déclaration des variables
		Dim codeLeft, codeWidth, labelWidth, spacing, gap As Integer
		Dim reserved As Integer

		SelectRadioButton.Top = 0
		SelectRadioButton.Visible = _isChecked

		' Sélection verrouillée
		If _isSelectionLocked Then
			SelectRadioButton.Text = _defaultText
			CodeTextBox.Visible = False
			LabelTextBox.Visible = False
			_buttonBounds = Rectangle.Empty
			Return
		End If

		SelectRadioButton.Text = String.Empty
		CodeTextBox.Visible = True
		LabelTextBox.Visible = True
		CodeTextBox.Font = Me.Font
		CodeTextBox.Top = 0
		LabelTextBox.Top = 0
		codeLeft = CInt(_leftInset * _scaleX)
		codeWidth = CInt(_fixedWidth * _scaleX)
		labelWidth = CInt(_dropDownWidth * _scaleX)
		spacing = CInt(_buttonSpacing * _scaleX)
		gap = CInt(12.0F * _scaleX)

		' Place réservée aux boutons
		If _isEditable OrElse _isChecked Then
			If _isDirty OrElse _isAutoFill Then
				reserved = _buttonBounds.Width + 3 + _clientBounds.Width + spacing
			Else
				reserved = _clientBounds.Width + 3
			End If
		ElseIf _isDirty Then
			reserved = _buttonBounds.Width + 3
		Else
			reserved = 0
		End If

		CodeTextBox.Width = codeWidth
		' A _leftInset of -1 or less anchors the boxes to the right. With Width 300, label 150
		' and reserved 40, the label starts at 110 and the code box ends gap pixels before it.
		If _leftInset > -1 Then
			CodeTextBox.Left = codeLeft
			LabelTextBox.Left = CodeTextBox.Right + gap
			' The label box shrinks so the reserved button area stays inside the control. It
			' never widens beyond the scaled _dropDownWidth.
			LabelTextBox.Width = Math.Min(labelWidth, Me.Width - LabelTextBox.Left - reserved)
		Else
			LabelTextBox.Width = labelWidth
			LabelTextBox.Left = Me.Width - labelWidth - reserved
			CodeTextBox.Left = LabelTextBox.Left - codeWidth - gap
		End If

	End Sub

	Private Sub LayoutNormalImageRect()

		' Déclaration des variables
		Dim imageSize As Size

		' This reads CodeTextBox.Left, so it must run after LayoutControls has placed the code
		' box. Without an image, a square of Height - 2 is reserved.
		If _imageVisible Then
			If _imageNormal Is Nothing Then
				imageSize = New Size(Me.Height - 2, Me.Height - 2)
			Else
				imageSize = _imageNormal.Size
			End If
			imageSize.Width = CInt(imageSize.Width * _scaleX)
			imageSize.Height = CInt(imageSize.Height * _scaleY)
			_leftButtonBounds.X = CodeTextBox.Left - imageSize.Width - 3
			If CodeTextBox.Multiline Then
				_leftButtonBounds.Y = 2
			Else
				' Centred vertically, then raised 1 px. Multiline boxes pin the image 2 px
				' from the top instead.
				_leftButtonBounds.Y = (Me.Height - imageSize.Height) \ 2 - 1
			End If
			_leftButtonBounds.Width = imageSize.Width
			_leftButtonBounds.Height = imageSize.Height
		Else
			_leftButtonBounds = New Rectangle(0, 0, 0, 0)
		End If

	End Sub

	Private Sub LayoutButtonRects()

		' Déclaration des variables
		Dim buttonSize, iconSize As Size
		Dim codeLeft, codeWidth, labelWidth, spacing As Integer
		Dim gap As Integer = CInt(12.0F * _scaleX)
		Dim reserved As Integer

		If _isEditable OrElse _isChecked Then
			If _isDirty OrElse _isAutoFill Then
				If _disabledImage Is Nothing Then
					buttonSize = New Size(Me.Height - 2, Me.Height - 2)
				Else
					buttonSize = _disabledImage.Size
				End If
				If Not _isChecked OrElse _iconImage Is Nothing Then
					iconSize = New Size(Me.Height - 2, Me.Height - 2)
				Else
					iconSize = _iconImage.Size
				End If
				buttonSize.Width = CInt(buttonSize.Width * _scaleX)
				buttonSize.Height = CInt(buttonSize.Height * _scaleY)
				iconSize.Width = CInt(iconSize.Width * _scaleX)
				iconSize.Height = CInt(iconSize.Height * _scaleY)
				' CodeTextBox.Width was already scaled in LayoutControls and is used as is
				' here, so label widths match LayoutControls whatever the scale.
				codeWidth = CodeTextBox.Width
				spacing = CInt(_buttonSpacing * _scaleX)
				If _leftInset > -1 Then
					codeLeft = CInt(_leftInset * _scaleX)
					reserved = buttonSize.Width + 3 + iconSize.Width + spacing
					labelWidth = CInt(Math.Min(_dropDownWidth * _scaleX, Me.Width - codeLeft - reserved - gap - codeWidth))
					_buttonBounds.X = codeLeft + codeWidth + gap + labelWidth + 3
					_clientBounds.X = _buttonBounds.X + buttonSize.Width + spacing
				Else
					' Right-aligned, the button sits left of the icon with spacing between
					' them. With Width 300, both 20 wide and spacing 4, the button is at 255
					' and the icon at 279, ending 1 px before the right edge.
					_buttonBounds.X = Me.Width - buttonSize.Width - iconSize.Width - 1 - spacing
					_clientBounds.X = Me.Width - iconSize.Width - 1
				End If
				If CodeTextBox.Multiline Then
					_buttonBounds.Y = 2
					_clientBounds.Y = 2
				Else
					_buttonBounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
					_clientBounds.Y = (Me.Height - iconSize.Height) \ 2 - 1
				End If
				_buttonBounds.Width = buttonSize.Width
				_buttonBounds.Height = buttonSize.Height
				_clientBounds.Width = iconSize.Width
				_clientBounds.Height = iconSize.Height
				Return
			End If
			If Not _isChecked OrElse _iconImage Is Nothing Then
				buttonSize = New Size(Me.Height - 2, Me.Height - 2)
			Else
				buttonSize = _iconImage.Size
			End If
			buttonSize.Width = CInt(buttonSize.Width * _scaleX)
			buttonSize.Height = CInt(buttonSize.Height * _scaleY)
			codeWidth = CodeTextBox.Width
			If _leftInset > -1 Then
				codeLeft = CInt(_leftInset * _scaleX)
				reserved = buttonSize.Width + 3
				labelWidth = CInt(Math.Min(_dropDownWidth * _scaleX, Me.Width - codeLeft - reserved - gap - codeWidth))
				_clientBounds.X = codeLeft + codeWidth + gap + labelWidth + 3
			Else
				_clientBounds.X = Me.Width - buttonSize.Width - 1
			End If
			If CodeTextBox.Multiline Then
				_clientBounds.Y = 2
			Else
				_clientBounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
			End If
			_clientBounds.Width = buttonSize.Width
			_clientBounds.Height = buttonSize.Height
			Return
		End If

		If _isDirty Then
			If _disabledImage Is Nothing Then
				buttonSize = New Size(Me.Height - 2, Me.Height - 2)
			Else
				buttonSize = _disabledImage.Size
			End If
			buttonSize.Width = CInt(buttonSize.Width * _scaleX)
			buttonSize.Height = CInt(buttonSize.Height * _scaleY)
			If _leftInset > -1 Then
				codeLeft = CInt(_leftInset * _scaleX)
				reserved = buttonSize.Width + 3
				codeWidth = CInt(Math.Min(_fixedWidth * _scaleX, Me.Width - codeLeft - reserved))
				reserved = buttonSize.Width + 3
				labelWidth = CInt(Math.Min(_dropDownWidth * _scaleX, Me.Width - codeLeft - reserved - gap - codeWidth))
				_buttonBounds.X = codeLeft + codeWidth + gap + labelWidth + 3
			Else
				_buttonBounds.X = Me.Width - buttonSize.Width - 1
			End If
			If CodeTextBox.Multiline Then
				_buttonBounds.Y = 2
			Else
				_buttonBounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
			End If
			_buttonBounds.Width = buttonSize.Width
			_buttonBounds.Height = buttonSize.Height
			Return
		End If

		' No button and no icon or swatch, so both rectangles are empty and nothing reserves
		' width.
		_buttonBounds = New Rectangle(0, 0, 0, 0)
		_clientBounds = New Rectangle(0, 0, 0, 0)

	End Sub

	' Dessin du contrôle
	Private Sub PaintControl(ByVal canvas As Graphics)

		' Déclaration des variables
		Dim borderPen As Pen

		' Image de gauche
		If _imageVisible Then
			' A missing image is drawn as a black outline so the clickable area stays visible.
			If _imageNormal Is Nothing Then
				borderPen = New Pen(Color.Black, 1.0F)
				canvas.DrawRectangle(borderPen, _leftButtonBounds)
				borderPen.Dispose()
				borderPen = Nothing
			Else
				If _isFiltering Then
					_colorManager.DrawButtonHighlight(canvas, _leftButtonBounds, False, VSColorManager.HighlightMode.Pushed)
				End If
				' _isDirty2 chooses between the image as is and its disabled rendering over
				' BackColor.
				If _isDirty2 Then
					canvas.DrawImage(_imageNormal, _leftButtonBounds,
						New Rectangle(0, 0, _imageNormal.Width, _imageNormal.Height), GraphicsUnit.Pixel)
				Else
					_colorManager.DrawImageDisabled(canvas, _imageNormal, _leftButtonBounds, Me.BackColor)
				End If
			End If
		End If

		' Bouton
		If _isDirty Then
			If _disabledImage Is Nothing Then
				borderPen = New Pen(Color.Black, 1.0F)
				canvas.DrawRectangle(borderPen, _buttonBounds)
				borderPen.Dispose()
				borderPen = Nothing
			Else
				If _isMultiline Then
					_colorManager.DrawButtonHighlight(canvas, _buttonBounds, False, VSColorManager.HighlightMode.Pushed)
				End If
				If _isAutoSize Then
					canvas.DrawImage(_disabledImage, _buttonBounds,
						New Rectangle(0, 0, _disabledImage.Width, _disabledImage.Height), GraphicsUnit.Pixel)
				Else
					_colorManager.DrawImageDisabled(canvas, _disabledImage, _buttonBounds, Me.BackColor)
				End If
			End If
		End If

		' Icône ou couleur
		If _isChecked AndAlso _checkedOnFocus Then
			If _iconImage Is Nothing Then
				borderPen = New Pen(Color.Black, 1.0F)
				canvas.DrawRectangle(borderPen, _clientBounds)
				borderPen.Dispose()
				borderPen = Nothing
			Else
				canvas.DrawImage(_iconImage, _clientBounds,
					New Rectangle(0, 0, _iconImage.Width, _iconImage.Height), GraphicsUnit.Pixel)
			End If
		ElseIf _isEditable Then
			Using swatchBrush As New SolidBrush(_colorValue)
				canvas.FillRectangle(swatchBrush, _clientBounds)
			End Using
			canvas.DrawRectangle(Pens.Gray, _clientBounds)
		End If

	End Sub

	Private Sub ApplyDataType()

		Select Case _dataType
			Case eTextBoxDataType.[Integer]
				_validationRegex = Nothing
				If _isZeroPadded Then
					_filterText = New String(CType(StringTable.cmj(36354), Char()))
				Else
					_filterText = New String(CType(StringTable.cmj(36382), Char()))
				End If
				' _codeValue and _labelValue must not be Nothing, since Length is read
				' directly.
				If _codeValue.Length > 0 Then
					_filterText = StringTable.cmj(36380) & _codeValue & StringTable.cmj(36378) & _filterText
				End If
				If _labelValue.Length > 0 Then
					_filterText &= StringTable.cmj(36375) & _labelValue & StringTable.cmj(36380)
				End If
				_filterText &= StringTable.cmj(36372)
			Case eTextBoxDataType.[Decimal]
				_validationRegex = Nothing
				If _isZeroPadded Then
					' PadRight sets the total length, so with _maxCodeLength 3 the mask
					' becomes 7 characters zero-padded, or 5 otherwise.
					_filterText = New String(CType(StringTable.cmj(36370), Char())).PadRight(_maxCodeLength + 4, "0"c)
				Else
					_filterText = New String(CType(StringTable.cmj(36845), Char())).PadRight(_maxCodeLength + 2, "0"c)
				End If
				If _codeValue.Length > 0 Then
					_filterText = StringTable.cmj(36380) & _codeValue & StringTable.cmj(36378) & _filterText
				End If
				If _labelValue.Length > 0 Then
					_filterText &= StringTable.cmj(36375) & _labelValue & StringTable.cmj(36380)
				End If
				_filterText &= StringTable.cmj(36372)
			Case eTextBoxDataType.MinTimeSpan
				_validationRegex = New Regex(StringTable.cmj(36842), RegexOptions.IgnoreCase)
				_filterText = ""
			Case Else
				_validationRegex = Nothing
				_filterText = ""
		End Select

		' Set for every data type, including MinTimeSpan and the default case.
		_isNumericOnly = True

	End Sub

	Private Function FormatLong(value As Long) As String
		Return value.ToString(StringTable.cmj(36821))
	End Function

	Private Function FormatDouble(value As Double) As String
		Return value.ToString(StringTable.cmj(36819)).Replace(StringTable.cmj(36774), StringTable.cmj(36772))
	End Function

	''' <summary>
	''' Nothing, empty, malformed and out-of-range text all return 0, so 0 cannot tell invalid
	''' input from a real zero. Leading or trailing spaces are not allowed by these styles and
	''' also give 0.
	''' </summary>
	Private Function ParseLong(text As String) As Long
		' Si la chaine est vide
		If text Is Nothing Then Return 0
		' Pas de texte : 0
		If text.Length = 0 Then Return 0
		' Tentative de conversion
		Try
			' With no provider given, thousands separators follow the current culture.
			ParseLong = Int64.Parse(text, Globalization.NumberStyles.AllowLeadingSign Or
				Globalization.NumberStyles.AllowThousands)
		Catch
			ParseLong = 0
		End Try
	End Function

	Private Function ParseDouble(text As String) As Double
		' Si la chaine est vide
		If text Is Nothing Then Return 0
		' Pas de texte : 0
		If text.Length = 0 Then Return 0
		' Remplacement du séparateur décimal
		text = text.Replace(StringTable.cmj(36770), _numberFormat.NumberDecimalSeparator)
		' Tentative de conversion
		Try
			' Exponents and surrounding whitespace are rejected by these styles, and any
			' failure yields 0.
			ParseDouble = Double.Parse(text, Globalization.NumberStyles.AllowLeadingSign Or
				Globalization.NumberStyles.AllowDecimalPoint Or
				Globalization.NumberStyles.AllowThousands)
		Catch
			ParseDouble = 0
		End Try
	End Function

End Class
