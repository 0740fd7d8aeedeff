' Turns the stored box value into display text according to the data type, checks user input
' against numeric ranges, zero rules and length limits, and exposes the control's box properties.
' Input reaches the validators through f_Valider_Saisie, which the Text setter and the three
' button actions call before ParseText; a failing check selects the inner box text and shows a
' modal message through ShowValidationError. The formatting routines read _BoxText and write their
' result into InnerBox.Text, leaving _BoxText unchanged; the numeric and time ones call
' ApplyDataType first while _formatInitialized is false. ApplyStyle switches colors, selectability
' and a copy-only context menu on _readOnly.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Partial Public Class VSTextBox
    Inherits UserControl

#Region "Declaration des variables"

#End Region

#Region "Fonctions internes (formats)"

    'Formatage du premier champ (numeric)
    Private Sub FormatDecimalText()
        ' Under ZeroYes an empty value stays blank and returns before parsing; under the other
        ' zero rules empty text goes on to TextToDouble like any other value.
        Select Case _zeroBehavior
            Case eTextBoxZero.ZeroYes
                Select Case _BoxText.Length
                    Case 0
                        InnerBox.Text = ""
                        Exit Sub
                End Select
        End Select
        Dim numericValue As Double = TextToDouble(_BoxText)
        ' ApplyDataType runs before _displayFormat is used below, so a format is in place even if
        ' the data type was never applied.
        If Not _formatInitialized Then
            ApplyDataType()
        End If
        ' A zero value is hidden only under ZeroYesHide; every other value, zero included, is
        ' shown through _displayFormat.
        Select Case numericValue
            Case 0.0#
                Select Case _zeroBehavior
                    Case eTextBoxZero.ZeroYesHide
                        InnerBox.Text = ""
                    Case Else
                        InnerBox.Text = numericValue.ToString(_displayFormat)
                End Select
            Case Else
                InnerBox.Text = numericValue.ToString(_displayFormat)
        End Select
    End Sub

    'Formatage du premier champ (time long)
    Private Sub FormatTimeText()
        If Not _formatInitialized Then ApplyDataType()
        ' Lowercases the text and applies four table-driven substitutions, the last one removing
        ' its token, so the text can be matched by _validationRegex.
        Dim normalizedText As String = _BoxText.ToLower.Replace(StringTable.cmj(45603), StringTable.cmj(45631)).Replace(StringTable.cmj(45629), StringTable.cmj(45625)).Replace(StringTable.cmj(45623), StringTable.cmj(45618)).Replace(StringTable.cmj(45616), "")
        Dim totalMinutes As Double
        Dim duration As TimeSpan
        Dim days, hours, minutes As Int32
        Dim timeMatch As Match = _validationRegex.Match(normalizedText)
        ' A named group that did not match has an empty Value, and Val of an empty string is 0, so
        ' any missing part counts as zero.
        days = CInt(Val(timeMatch.Groups(StringTable.cmj(45629)).Value))
        hours = CInt(Val(timeMatch.Groups(StringTable.cmj(45582)).Value))
        minutes = CInt(Val(timeMatch.Groups(StringTable.cmj(45603)).Value))
        ' Total in minutes, weighting days by 1440 and hours by 60; e.g. days=1, hours=2, minutes=30 gives
        ' 1440+120+30 = 1590.
        totalMinutes = days * (24 * 60) + hours * 60 + minutes
        Select Case totalMinutes
            Case 0.0#
                Select Case _zeroBehavior
                    Case eTextBoxZero.ZeroYesHide
                        InnerBox.Text = ""
                    Case Else
                        duration = TimeSpan.FromMinutes(totalMinutes)
                        ' Hours come from the floor of TotalHours, so they do not wrap at 24: 1590
                        ' minutes gives TotalHours 26.5, shown as 26, then the table separator,
                        ' then the minutes padded to "30".
                        InnerBox.Text = Math.Floor(duration.TotalHours).ToString & StringTable.cmj(45577) & duration.Minutes.ToString.PadLeft(2, "0"c)
                End Select
            Case Else
                duration = TimeSpan.FromMinutes(totalMinutes)
                InnerBox.Text = Math.Floor(duration.TotalHours).ToString & StringTable.cmj(45577) & duration.Minutes.ToString.PadLeft(2, "0"c)

        End Select
    End Sub

    'Formatage du premier champ (aucun format)
    Private Sub ApplyTextLimit()
        ' Only the displayed text is cut; _BoxText keeps its full length. With _maxTextLength 5,
        ' "abcdefgh" is shown as "abcde".
        If _BoxText.Length > _maxTextLength Then
            InnerBox.Text = _BoxText.Substring(0, _maxTextLength)
        Else
            InnerBox.Text = _BoxText
        End If
    End Sub

    'Formatage des couleurs
    Private Sub ApplyStyle()
        ' A read-only box is made non-selectable; an editable one is selectable again.
        Select Case _readOnly
            Case True
                Me.SetStyle(ControlStyles.Selectable, False)
            Case False
                Me.SetStyle(ControlStyles.Selectable, True)
        End Select
        Select Case _readOnly
            Case True
                InnerBox.BackColor = _boxRoBackColor
                InnerBox.ForeColor = _boxRoForeColor
                ' The menu is rebuilt on each read-only call, so the previous one is disposed
                ' first.
                If _contextMenu IsNot Nothing Then _contextMenu.Dispose()
                _contextMenu = New ContextMenuStrip
                ' The single menu entry copies through CopyToClipboard; its caption is
                ' _contextMenuItemText when set, otherwise a default from the string table.
                If _contextMenuItemText.Length > 0 Then
                    _contextMenu.Items.Add(_contextMenuItemText, Nothing, AddressOf CopyToClipboard)
                Else
                    _contextMenu.Items.Add(StringTable.cmj(45575), Nothing, AddressOf CopyToClipboard)
                End If
                InnerBox.ContextMenuStrip = _contextMenu
            Case False
                InnerBox.BackColor = _backgroundColor
                InnerBox.ForeColor = _boxForeColor
                ' Editable boxes get no context menu.
                InnerBox.ContextMenuStrip = Nothing
        End Select
    End Sub

    'Fonction à surcharger dans les classes dérivées
    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        ' The one-argument form passes Nothing for the value, so only the pass or fail result is
        ' kept.
        Return f_Valider_Saisie(p_Text, Nothing)
    End Function

    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        ' Decimal and Integer types get range and zero checks; every other data type falls to the
        ' text-length rule. All three receive the text after StripUnits.
        Select Case _dataType
            Case eTextBoxDataType.Decimal
                Return ValidateDecimalInput(StripUnits(p_Text), p_Value)
            Case eTextBoxDataType.Integer
                Return ValidateIntegerInput(StripUnits(p_Text), p_Value)
            Case Else
                Return ValidateTextInput(StripUnits(p_Text), p_Value)
        End Select
    End Function

    'Fonction de validation des nombres entiers
    Private Function ValidateIntegerInput(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        'Variable gerant la valeur de retour de la fonction.
        Dim result As Boolean
        Dim number As Long
        ' Empty input is read as 0, so it is then judged by the zero rule rather than rejected as
        ' unparsable.
        Select Case p_Text.Length
            Case 0
                number = 0
            Case Else
                Try
                    ' Parsing uses the current culture and accepts a sign and group separators but
                    ' no decimal point, so "1.5" fails and the range message is shown.
                    number = Long.Parse(p_Text, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands)
                Catch
                    InnerBox.Select(0, InnerBox.Text.Length)
                    ShowValidationError(1)
                    result = False
                    Return result
                End Try
        End Select
        Select Case number
            ' The range check is inclusive at both ends and applies only to non-zero values.
            Case Is <> 0
                'On vérifie que le nombre est dans les limites
                If number < _minValue Or number > _maxValue Then
                    InnerBox.Select(0, InnerBox.Text.Length)
                    ShowValidationError(1)
                    result = False
                    Return result
                End If
            Case Else
                ' Zero is rejected only under ZeroNo; ZeroYes and ZeroYesHide accept it.
                Select Case _zeroBehavior
                    Case eTextBoxZero.ZeroNo
                        InnerBox.Select(0, InnerBox.Text.Length)
                        ShowValidationError(1)
                        result = False
                        Return result
                End Select
        End Select
        p_Value = number
        result = True
        Return result
    End Function

    'Fonction de validation des nombres decimaux
    Private Function ValidateDecimalInput(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        'Variable gerant la valeur de retour de la fonction.
        Dim result As Boolean
        Dim number As Double
        Select Case p_Text.Length
            Case 0
                number = 0.0#
            Case Else
                Try
                    ' Also accepts a decimal point, parsed with the current culture.
                    number = Double.Parse(p_Text, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowThousands)
                    ' Rounding happens before the range check and uses Math.Round's default
                    ' to-even rule: with 2 places, "9.996" becomes 10 and passes a maximum of 10,
                    ' 0.125 becomes 0.12, and "0.004" becomes 0 and then falls under the zero
                    ' rule.
                    number = Math.Round(number, _decimalPlaces)
                Catch
                    InnerBox.Select(0, InnerBox.Text.Length)
                    ShowValidationError(1)
                    result = False
                    Return result
                End Try
        End Select
        Select Case number
            Case Is <> 0.0#
                'On vérifie que le nombre est dans les limites
                If number < _minValue Or number > _maxValue Then
                    InnerBox.Select(0, InnerBox.Text.Length)
                    ShowValidationError(1)
                    result = False
                    Return result
                End If
            Case Else
                Select Case _zeroBehavior
                    Case eTextBoxZero.ZeroNo
                        InnerBox.Select(0, InnerBox.Text.Length)
                        ShowValidationError(1)
                        result = False
                        Return result
                End Select
        End Select
        p_Value = number
        result = True
        Return result
    End Function

    'Fonction de validation du texte.
    Private Function ValidateTextInput(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        ' Never fails: overlong text is truncated in the returned value and still accepted.
        If p_Text.Length > _maxTextLength Then
            p_Text = p_Text.Substring(0, _maxTextLength)
        End If
        p_Value = (p_Text)
        Return True
    End Function

    'Affichage du message d'erreur de saisie
    Private Sub ShowValidationError(ByVal p_Code As Int32)
        Dim message As String = Nothing
        ' Code 1 is the range message; parse failures use it too. Other codes use the
        ' incorrect-value message.
        Select Case p_Code
            Case 1
                If _msgMinMax.Length > 0 Then
                    ' A custom template has two tokens replaced by the minimum and maximum, each
                    ' formatted with _displayFormat.
                    message = _msgMinMax.Replace(StringTable.cmj(45597), _minValue.ToString(_displayFormat))
                    message = message.Replace(StringTable.cmj(45568), _maxValue.ToString(_displayFormat))
                Else
                    ' Without a template the message is assembled from string-table pieces around
                    ' the formatted limits.
                    message = StringTable.cmj(45594) & _minValue.ToString(_displayFormat) & StringTable.cmj(46069) & _maxValue.ToString(_displayFormat) & StringTable.cmj(46064)
                End If
            Case Else
                If _msgIncorrectValue.Length > 0 Then
                    message = _msgIncorrectValue
                Else
                    message = StringTable.cmj(46030)
                End If
        End Select
        ' The modal box is titled with LabelText, so any caller of a validator, including the Text
        ' setter, can show it.
        MsgBox(message, MsgBoxStyle.Exclamation, LabelText)
    End Sub

#End Region

#Region "Evènements cliques souris"

    'Simulation de l'évènement clic pour le premier bouton.
    Protected Sub f_Action_LbtnClic()
        ' The button must exist and be enabled; read-only boxes raise the event without
        ' validation.
        If _hasPrimaryButton = True Then
            If _primaryButtonEnabled = True Then
                If _readOnly = True Then
                    ' The backing field is copied to a local before the null check so the handler
                    ' cannot vanish between the check and the call.
                    Dim handler As EventHandler = LeftButtonClickEvent
                    If handler Is Nothing Then Exit Sub
                    handler.Invoke(Me, New EventArgs)
                Else
                    ' Invalid input keeps the focus in the box and the event is not raised; valid
                    ' input is applied through ParseText before handlers run, so they see the new
                    ' value.
                    If f_Valider_Saisie(InnerBox.Text) = False Then
                        InnerBox.Focus()
                    Else
                        ParseText(InnerBox.Text)
                        Dim handler As EventHandler = LeftButtonClickEvent
                        If handler Is Nothing Then Exit Sub
                        handler.Invoke(Me, New EventArgs)
                    End If
                End If
            End If
        End If
    End Sub

    'Simulation de l'évènement clic pour le second bouton.
    Protected Sub f_Action_RbtnClic()
        ' Same sequence as the first button, for the second button's flags and event.
        If _hasSecondaryButton = True Then
            If _secondaryButtonEnabled = True Then
                If _readOnly = True Then
                    Dim handler As EventHandler = RightButtonClickEvent
                    If handler Is Nothing Then Exit Sub
                    handler.Invoke(Me, New EventArgs)
                Else
                    If f_Valider_Saisie(InnerBox.Text) = False Then
                        InnerBox.Focus()
                    Else
                        ParseText(InnerBox.Text)
                        Dim handler As EventHandler = RightButtonClickEvent
                        If handler Is Nothing Then Exit Sub
                        handler.Invoke(Me, New EventArgs)
                    End If
                End If
            End If
        End If
    End Sub

    'Simulation de l'évènement clic pour le troisième bouton.
    Protected Sub f_Action_Rbtn2Clic()
        ' Same sequence again, for the third button's flags and event.
        If _hasTertiaryButton = True Then
            If _tertiaryButtonEnabled = True Then
                If _readOnly = True Then
                    Dim handler As EventHandler = RightButton2ClickEvent
                    If handler Is Nothing Then Exit Sub
                    handler.Invoke(Me, New EventArgs)
                Else
                    If f_Valider_Saisie(InnerBox.Text) = False Then
                        InnerBox.Focus()
                    Else
                        ParseText(InnerBox.Text)
                        Dim handler As EventHandler = RightButton2ClickEvent
                        If handler Is Nothing Then Exit Sub
                        handler.Invoke(Me, New EventArgs)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Hidden from the designer and not serialized; reads return the displayed text, not _BoxText.
    ''' </summary>
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property Text() As String
        Get
            Return InnerBox.Text
        End Get
        Set(ByVal Value As String)
            ' A value that fails validation is dropped, after the validator has shown its message.
            If f_Valider_Saisie(Value) Then
                ParseText(Value)
            End If
        End Set
    End Property

    <Category("Box")> <DefaultValue("")> <Bindable(True)> <Description("La valeur contenue dans ce controle.")> Public Property BoxText() As String
        Get
            Return _BoxText
        End Get
        Set(ByVal Value As String)
            ' Stores the value without validation, refreshes the display, then pushes it to the
            ' bound source when a binding exists.
            _BoxText = (Value)
            f_Afficher_Valeur()
            If _dataBinding Is Nothing Then Exit Property
            _dataBinding.WriteValue()
        End Set
    End Property

    ''' <summary>
    ''' Layout values only request a repaint here; BoxWidth and Autoscaling follow the same pattern.
    ''' </summary>
    <Category("Box")> <DefaultValue(-1)> <Description("Position gauche de la partie 'boite' du controle.")> Public Property BoxLeft() As Int32
        Get
            Return _boxLeft
        End Get
        Set(ByVal Value As Int32)
            _boxLeft = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Box")> <DefaultValue(100)> <Description("Largeur de la partie 'boite' du controle.")> Public Property BoxWidth() As Int32
        Get
            Return _boxWidth
        End Get
        Set(ByVal Value As Int32)
            _boxWidth = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Box")> <DefaultValue(False)> <Description("Active ou non la mise à l'échelle automatique par rapport aux propriétés d'affichage de l'ordinateur.")> Public Property Autoscaling() As Boolean
        Get
            Return _autoscaling
        End Get
        Set(ByVal Value As Boolean)
            _autoscaling = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Border style lives on the inner box rather than on this control.
    ''' </summary>
    <Category("Box")> <DefaultValue(GetType(BorderStyle), "FixedSingle")> <Description("Style de la bordure du controle.")> Public Shadows Property BorderStyle() As BorderStyle
        Get
            Return InnerBox.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            InnerBox.BorderStyle = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Selection start and length pass straight through to the inner box and are kept out of the
    ''' designer.
    ''' </summary>
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property SelectionStart() As Int32
        Get
            Return InnerBox.SelectionStart
        End Get
        Set(ByVal Value As Int32)
            InnerBox.SelectionStart = Value
        End Set
    End Property

    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property SelectionLength() As Int32
        Get
            Return InnerBox.SelectionLength
        End Get
        Set(ByVal Value As Int32)
            InnerBox.SelectionLength = Value
        End Set
    End Property

#End Region

End Class
