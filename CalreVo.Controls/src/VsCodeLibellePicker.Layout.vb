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
		Dim screenBounds As Rectangle = Me.RectangleToScreen(_rightButtonBounds)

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
		If Not _autoscaling Then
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
		If _leftButtonVisible Then
			If _leftButtonImage Is Nothing Then
				resources = New ResourceManager(StringTable.cmj(36421), Me.GetType().Assembly)
				' A missing resource gives Nothing and leaves no left image. A resource of
				' another type makes CType throw.
				resourceIcon = CType(resources.GetObject(StringTable.cmj(36393)), Icon)
				If resourceIcon Is Nothing Then
					_leftButtonImage = Nothing
				Else
					_leftButtonImage = resourceIcon.ToBitmap()
				End If
			End If
		Else
			_leftButtonImage = Nothing
		End If

		' Image du bouton
		If _rightButtonVisible OrElse (_afficheCouleur AndAlso _keepRightButtonSpace) Then
			If _rightButtonImage Is Nothing Then
				If resources Is Nothing Then
					resources = New ResourceManager(StringTable.cmj(36421), Me.GetType().Assembly)
				End If
				_rightButtonImage = CType(resources.GetObject(StringTable.cmj(36410)), Image)
			End If
		Else
			_rightButtonImage = Nothing
		End If

		' Icône
		If _selectionnable Then
			If _rightButton2Image Is Nothing Then
				If resources Is Nothing Then
					resources = New ResourceManager(StringTable.cmj(36421), Me.GetType().Assembly)
				End If
				_rightButton2Image = CType(resources.GetObject(StringTable.cmj(36403)), Image)
			End If
		Else
			_rightButton2Image = Nothing
		End If

		_imagesLoaded = True

	End Sub

	''' <summary>
	''' Reserved width comes from _rightButtonBounds and _rightButton2Bounds as left by the last
	''' LayoutButtonRects. That method in turn reads the CodeTextBox.Width set here, so the two
	''' must run in a consistent order or the label box and buttons will overlap.
	''' </summary>
	Private Sub LayoutControls()

		' Déclaration des variables
		Dim codeLeft, codeWidth, labelWidth, spacing, gap As Integer
		Dim reserved As Integer

		SelectRadioButton.Top = 0
		SelectRadioButton.Visible = _selectionnable

		' Sélection verrouillée
		If _libelleSeul Then
			SelectRadioButton.Text = _defaultText
			CodeTextBox.Visible = False
			LabelTextBox.Visible = False
			_rightButtonBounds = Rectangle.Empty
			Return
		End If

		SelectRadioButton.Text = String.Empty
		CodeTextBox.Visible = True
		LabelTextBox.Visible = True
		CodeTextBox.Font = Me.Font
		CodeTextBox.Top = 0
		LabelTextBox.Top = 0
		codeLeft = CInt(_boxLeft * _scaleX)
		codeWidth = CInt(_boxWidth * _scaleX)
		labelWidth = CInt(_libelleBoxWidth * _scaleX)
		spacing = CInt(_buttonSpacing * _scaleX)
		gap = CInt(12.0F * _scaleX)

		' Place réservée aux boutons
		If _afficheCouleur OrElse _selectionnable Then
			If _rightButtonVisible OrElse _keepRightButtonSpace Then
				reserved = _rightButtonBounds.Width + 3 + _rightButton2Bounds.Width + spacing
			Else
				reserved = _rightButton2Bounds.Width + 3
			End If
		ElseIf _rightButtonVisible Then
			reserved = _rightButtonBounds.Width + 3
		Else
			reserved = 0
		End If

		CodeTextBox.Width = codeWidth
		' A _boxLeft of -1 or less anchors the boxes to the right. With Width 300, label 150
		' and reserved 40, the label starts at 110 and the code box ends gap pixels before it.
		If _boxLeft > -1 Then
			CodeTextBox.Left = codeLeft
			LabelTextBox.Left = CodeTextBox.Right + gap
			' The label box shrinks so the reserved button area stays inside the control. It
			' never widens beyond the scaled _libelleBoxWidth.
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
		If _leftButtonVisible Then
			If _leftButtonImage Is Nothing Then
				imageSize = New Size(Me.Height - 2, Me.Height - 2)
			Else
				imageSize = _leftButtonImage.Size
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

		If _afficheCouleur OrElse _selectionnable Then
			If _rightButtonVisible OrElse _keepRightButtonSpace Then
				If _rightButtonImage Is Nothing Then
					buttonSize = New Size(Me.Height - 2, Me.Height - 2)
				Else
					buttonSize = _rightButtonImage.Size
				End If
				If Not _selectionnable OrElse _rightButton2Image Is Nothing Then
					iconSize = New Size(Me.Height - 2, Me.Height - 2)
				Else
					iconSize = _rightButton2Image.Size
				End If
				buttonSize.Width = CInt(buttonSize.Width * _scaleX)
				buttonSize.Height = CInt(buttonSize.Height * _scaleY)
				iconSize.Width = CInt(iconSize.Width * _scaleX)
				iconSize.Height = CInt(iconSize.Height * _scaleY)
				' CodeTextBox.Width was already scaled in LayoutControls and is used as is
				' here, so label widths match LayoutControls whatever the scale.
				codeWidth = CodeTextBox.Width
				spacing = CInt(_buttonSpacing * _scaleX)
				If _boxLeft > -1 Then
					codeLeft = CInt(_boxLeft * _scaleX)
					reserved = buttonSize.Width + 3 + iconSize.Width + spacing
					labelWidth = CInt(Math.Min(_libelleBoxWidth * _scaleX, Me.Width - codeLeft - reserved - gap - codeWidth))
					_rightButtonBounds.X = codeLeft + codeWidth + gap + labelWidth + 3
					_rightButton2Bounds.X = _rightButtonBounds.X + buttonSize.Width + spacing
				Else
					' Right-aligned, the button sits left of the icon with spacing between
					' them. With Width 300, both 20 wide and spacing 4, the button is at 255
					' and the icon at 279, ending 1 px before the right edge.
					_rightButtonBounds.X = Me.Width - buttonSize.Width - iconSize.Width - 1 - spacing
					_rightButton2Bounds.X = Me.Width - iconSize.Width - 1
				End If
				If CodeTextBox.Multiline Then
					_rightButtonBounds.Y = 2
					_rightButton2Bounds.Y = 2
				Else
					_rightButtonBounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
					_rightButton2Bounds.Y = (Me.Height - iconSize.Height) \ 2 - 1
				End If
				_rightButtonBounds.Width = buttonSize.Width
				_rightButtonBounds.Height = buttonSize.Height
				_rightButton2Bounds.Width = iconSize.Width
				_rightButton2Bounds.Height = iconSize.Height
				Return
			End If
			If Not _selectionnable OrElse _rightButton2Image Is Nothing Then
				buttonSize = New Size(Me.Height - 2, Me.Height - 2)
			Else
				buttonSize = _rightButton2Image.Size
			End If
			buttonSize.Width = CInt(buttonSize.Width * _scaleX)
			buttonSize.Height = CInt(buttonSize.Height * _scaleY)
			codeWidth = CodeTextBox.Width
			If _boxLeft > -1 Then
				codeLeft = CInt(_boxLeft * _scaleX)
				reserved = buttonSize.Width + 3
				labelWidth = CInt(Math.Min(_libelleBoxWidth * _scaleX, Me.Width - codeLeft - reserved - gap - codeWidth))
				_rightButton2Bounds.X = codeLeft + codeWidth + gap + labelWidth + 3
			Else
				_rightButton2Bounds.X = Me.Width - buttonSize.Width - 1
			End If
			If CodeTextBox.Multiline Then
				_rightButton2Bounds.Y = 2
			Else
				_rightButton2Bounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
			End If
			_rightButton2Bounds.Width = buttonSize.Width
			_rightButton2Bounds.Height = buttonSize.Height
			Return
		End If

		If _rightButtonVisible Then
			If _rightButtonImage Is Nothing Then
				buttonSize = New Size(Me.Height - 2, Me.Height - 2)
			Else
				buttonSize = _rightButtonImage.Size
			End If
			buttonSize.Width = CInt(buttonSize.Width * _scaleX)
			buttonSize.Height = CInt(buttonSize.Height * _scaleY)
			If _boxLeft > -1 Then
				codeLeft = CInt(_boxLeft * _scaleX)
				reserved = buttonSize.Width + 3
				codeWidth = CInt(Math.Min(_boxWidth * _scaleX, Me.Width - codeLeft - reserved))
				reserved = buttonSize.Width + 3
				labelWidth = CInt(Math.Min(_libelleBoxWidth * _scaleX, Me.Width - codeLeft - reserved - gap - codeWidth))
				_rightButtonBounds.X = codeLeft + codeWidth + gap + labelWidth + 3
			Else
				_rightButtonBounds.X = Me.Width - buttonSize.Width - 1
			End If
			If CodeTextBox.Multiline Then
				_rightButtonBounds.Y = 2
			Else
				_rightButtonBounds.Y = (Me.Height - buttonSize.Height) \ 2 - 1
			End If
			_rightButtonBounds.Width = buttonSize.Width
			_rightButtonBounds.Height = buttonSize.Height
			Return
		End If

		' No button and no icon or swatch, so both rectangles are empty and nothing reserves
		' width.
		_rightButtonBounds = New Rectangle(0, 0, 0, 0)
		_rightButton2Bounds = New Rectangle(0, 0, 0, 0)

	End Sub

	' Dessin du contrôle
	Private Sub PaintControl(ByVal canvas As Graphics)

		' Déclaration des variables
		Dim borderPen As Pen

		' Image de gauche
		If _leftButtonVisible Then
			' A missing image is drawn as a black outline so the clickable area stays visible.
			If _leftButtonImage Is Nothing Then
				borderPen = New Pen(Color.Black, 1.0F)
				canvas.DrawRectangle(borderPen, _leftButtonBounds)
				borderPen.Dispose()
				borderPen = Nothing
			Else
				If _leftButtonPressed Then
					_colorManager.DrawButtonHighlight(canvas, _leftButtonBounds, False, VSColorManager.HighlightMode.Pushed)
				End If
				' _leftButtonEnabled chooses between the image as is and its disabled rendering over
				' BackColor.
				If _leftButtonEnabled Then
					canvas.DrawImage(_leftButtonImage, _leftButtonBounds,
						New Rectangle(0, 0, _leftButtonImage.Width, _leftButtonImage.Height), GraphicsUnit.Pixel)
				Else
					_colorManager.DrawImageDisabled(canvas, _leftButtonImage, _leftButtonBounds, Me.BackColor)
				End If
			End If
		End If

		' Bouton
		If _rightButtonVisible Then
			If _rightButtonImage Is Nothing Then
				borderPen = New Pen(Color.Black, 1.0F)
				canvas.DrawRectangle(borderPen, _rightButtonBounds)
				borderPen.Dispose()
				borderPen = Nothing
			Else
				If _rightButtonPressed Then
					_colorManager.DrawButtonHighlight(canvas, _rightButtonBounds, False, VSColorManager.HighlightMode.Pushed)
				End If
				If _rightButtonEnabled Then
					canvas.DrawImage(_rightButtonImage, _rightButtonBounds,
						New Rectangle(0, 0, _rightButtonImage.Width, _rightButtonImage.Height), GraphicsUnit.Pixel)
				Else
					_colorManager.DrawImageDisabled(canvas, _rightButtonImage, _rightButtonBounds, Me.BackColor)
				End If
			End If
		End If

		' Icône ou couleur
		If _selectionnable AndAlso _isSelected Then
			If _rightButton2Image Is Nothing Then
				borderPen = New Pen(Color.Black, 1.0F)
				canvas.DrawRectangle(borderPen, _rightButton2Bounds)
				borderPen.Dispose()
				borderPen = Nothing
			Else
				canvas.DrawImage(_rightButton2Image, _rightButton2Bounds,
					New Rectangle(0, 0, _rightButton2Image.Width, _rightButton2Image.Height), GraphicsUnit.Pixel)
			End If
		ElseIf _afficheCouleur Then
			Using swatchBrush As New SolidBrush(_colorValue)
				canvas.FillRectangle(swatchBrush, _rightButton2Bounds)
			End Using
			canvas.DrawRectangle(Pens.Gray, _rightButton2Bounds)
		End If

	End Sub

	Private Sub ApplyDataType()

		Select Case _dataType
			Case eTextBoxDataType.[Integer]
				_validationRegex = Nothing
				If _thousandsVisible Then
					_displayFormat = New String(CType(StringTable.cmj(36354), Char()))
				Else
					_displayFormat = New String(CType(StringTable.cmj(36382), Char()))
				End If
				' _leftUnit and _rightUnit must not be Nothing, since Length is read
				' directly.
				If _leftUnit.Length > 0 Then
					_displayFormat = StringTable.cmj(36380) & _leftUnit & StringTable.cmj(36378) & _displayFormat
				End If
				If _rightUnit.Length > 0 Then
					_displayFormat &= StringTable.cmj(36375) & _rightUnit & StringTable.cmj(36380)
				End If
				_displayFormat &= StringTable.cmj(36372)
			Case eTextBoxDataType.[Decimal]
				_validationRegex = Nothing
				If _thousandsVisible Then
					' PadRight sets the total length, so with _decimalDigits 3 the mask
					' becomes 7 characters zero-padded, or 5 otherwise.
					_displayFormat = New String(CType(StringTable.cmj(36370), Char())).PadRight(_decimalDigits + 4, "0"c)
				Else
					_displayFormat = New String(CType(StringTable.cmj(36845), Char())).PadRight(_decimalDigits + 2, "0"c)
				End If
				If _leftUnit.Length > 0 Then
					_displayFormat = StringTable.cmj(36380) & _leftUnit & StringTable.cmj(36378) & _displayFormat
				End If
				If _rightUnit.Length > 0 Then
					_displayFormat &= StringTable.cmj(36375) & _rightUnit & StringTable.cmj(36380)
				End If
				_displayFormat &= StringTable.cmj(36372)
			Case eTextBoxDataType.MinTimeSpan
				_validationRegex = New Regex(StringTable.cmj(36842), RegexOptions.IgnoreCase)
				_displayFormat = ""
			Case Else
				_validationRegex = Nothing
				_displayFormat = ""
		End Select

		' Set for every data type, including MinTimeSpan and the default case.
		_formatInitialized = True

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
