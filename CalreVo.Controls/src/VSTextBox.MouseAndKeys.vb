' Hosts an inner text box and up to three clickable image buttons, and routes mouse, keyboard,
' validation and data-binding events between them and the control's own events. Painting redoes
' layout and height sync each time before drawing. A mouse-down over an enabled button arms a flag
' that the next mouse-up consumes to run that button's action. Key events from the inner box are
' forwarded first and then filtered by read-only mode and data type. Validation runs the internal
' check before the public Validating and ValidatingValue events, and the binding handlers map
' DBNull and empty text to empty or zero values.
Option Explicit On

Imports System.ComponentModel

Partial Public Class VSTextBox
    Inherits UserControl

#Region " Variables privées "
#End Region

    ''' <summary>
    ''' Shadows the inherited TextChanged, so code that subscribes through a UserControl reference
    ''' attaches to the base event and not to this one.
    ''' </summary>
    Public Shadows Event TextChanged As System.EventHandler

    ''' <summary>
    ''' Clearing the flag makes the next OnPaint call LoadImages again before drawing.
    ''' </summary>
    Private Sub ResetRedrawFlag(ByVal sender As Object, ByVal e As EventArgs)
        _imagesLoaded = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        UpdateAutoScale()

        ' LoadImages is skipped while _imagesLoaded is set; ResetRedrawFlag clears it.
        If Not _imagesLoaded Then
            LoadImages()
        End If

        ' ApplyDataType is called from paint whenever _formatInitialized is still false.
        If Not _formatInitialized Then
            Call ApplyDataType()
        End If

        ' A multiline inner box is stretched to the control's height, while a single-line box
        ' imposes its own height on the control.
        If InnerBox.Multiline Then InnerBox.Height = Height Else Height = InnerBox.Height

        ' Layout runs on every paint, before any drawing, so the button and text areas match the
        ' current size when PaintContent and PaintButtons draw.
        LayoutButtons()
        LayoutTextBox()
        LayoutPrimaryButton()
        PaintContent(pe.Graphics)
        PaintButtons(pe.Graphics)
    End Sub

    ''' <summary>
    ''' Invalidating makes OnPaint rerun the height sync and layout for the new size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Redessin du contrôle
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        If Not Me.DesignMode Then
            If Me.ActiveControl IsNot Nothing Then
                ' Only one button is armed per press, in the order left, right, second right. A press
                ' registers only while ActiveControl is set, and the armed action fires on mouse
                ' up.
                If _leftButtonBounds.Contains(e.X, e.Y) AndAlso _hasPrimaryButton AndAlso _primaryButtonEnabled Then _primaryButtonPressed = True : Me.Invalidate(_leftButtonBounds) : Exit Sub
                If _secondaryButtonBounds.Contains(e.X, e.Y) AndAlso _hasSecondaryButton AndAlso _secondaryButtonEnabled Then _secondaryButtonPressed = True : Me.Invalidate(_secondaryButtonBounds) : Exit Sub
                If _tertiaryButtonBounds.Contains(e.X, e.Y) AndAlso _hasTertiaryButton AndAlso _tertiaryButtonEnabled Then _tertiaryButtonPressed = True : Me.Invalidate(_tertiaryButtonBounds)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The armed action runs on any mouse-up, wherever the pointer is, because only the flag is
    ''' checked; each flag is cleared before its action so that action runs once.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        If Not Me.DesignMode Then
            If _primaryButtonPressed Then
                _primaryButtonPressed = False
                Me.Invalidate(_leftButtonBounds)
                Me.f_Action_LbtnClic()
            ElseIf _secondaryButtonPressed Then
                _secondaryButtonPressed = False
                Me.Invalidate(_secondaryButtonBounds)
                Me.f_Action_RbtnClic()
            ElseIf _tertiaryButtonPressed Then
                _tertiaryButtonPressed = False
                Me.Invalidate(_tertiaryButtonBounds)
                Me.f_Action_Rbtn2Clic()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the click handlers this also runs in design mode, and the hand cursor follows the
    ''' same button priority as OnMouseDown.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        If _hasPrimaryButton AndAlso _primaryButtonEnabled Then
            If _leftButtonBounds.Contains(e.X, e.Y) Then
                Me.Cursor = Cursors.Hand
                Exit Sub
            End If
        End If

        ' On affiche la main si l'on est sur l'image
        If _hasSecondaryButton AndAlso _secondaryButtonEnabled Then
            If _secondaryButtonBounds.Contains(e.X, e.Y) Then
                Me.Cursor = Cursors.Hand
                Exit Sub
            End If
        End If

        If _hasTertiaryButton AndAlso _tertiaryButtonEnabled Then
            If _tertiaryButtonBounds.Contains(e.X, e.Y) Then
                Me.Cursor = Cursors.Hand
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub RaiseKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerBox.KeyDown
        ' Outside subscribers see the key first; if one sets Handled, none of the control's own
        ' key handling runs.
        RaiseEvent KeyDown(Me, e)
        If Not e.Handled Then
            ' Reset on each unhandled key-down, so the flag only affects the KeyPress that
            ' directly follows a keypad decimal key-down.
            _decimalPointPressed = False

            If _readOnly Then
                Select Case e.KeyValue
                    Case Keys.Control

                    ' In read-only mode Enter only moves focus to the next tab stop, searching
                    ' nested controls and wrapping around.
                    Case 13
                        Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                        e.Handled = True

                    Case Keys.A
                        If e.Control Then InnerBox.SelectAll()
                        e.Handled = True

                    Case Keys.C
                        If e.Control Then InnerBox.Copy()
                        e.Handled = True

                    Case Keys.F7
                        Me.f_Action_RbtnClic()
                        e.Handled = True

                    Case Keys.F8
                        Me.f_Action_LbtnClic()
                        e.Handled = True

                    ' Every other key is swallowed in read-only mode, so editing keys such as
                    ' Delete reach the inner box already handled.
                    Case Else
                        e.Handled = True
                End Select
            Else
                Select Case e.KeyValue
                    ' Escape defers to f_Afficher_Valeur, and the key is marked handled so the
                    ' inner box does nothing more with it.
                    Case 27
                        f_Afficher_Valeur()
                        InnerBox.SelectionLength = 0
                        e.Handled = True

                    Case 13
                        ' In a multiline box Enter is left unhandled so it still inserts a line
                        ' break; otherwise focus moves on only when f_Valider_Saisie accepts the
                        ' text.
                        If Not InnerBox.Multiline Then
                            If f_Valider_Saisie(InnerBox.Text) Then
                                Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                            Else
                                InnerBox.Focus()
                            End If
                            e.Handled = True
                        End If

                    ' Keypad decimal key; not handled here so KeyPress can translate the character
                    ' it produces.
                    Case 110
                        _decimalPointPressed = True

                    Case Keys.A
                        If e.Control Then
                            InnerBox.SelectAll()
                            e.Handled = True
                        End If
                    Case Keys.F7
                        Me.f_Action_RbtnClic()
                        e.Handled = True
                    Case Keys.F8
                        Me.f_Action_LbtnClic()
                        e.Handled = True
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Read-only mode blocks all characters and skips the KeyPress event. Characters that pass the
    ''' data-type filter are forwarded, possibly rewritten.
    ''' </summary>
    Protected Overridable Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles InnerBox.KeyPress
        ' Si on est en mode lecture seul,
        If _readOnly Then e.Handled = True : Exit Sub
        Select Case _dataType
            Case eTextBoxDataType.Integer
                ' Integers accept digits, the culture's negative sign and group separator, and
                ' control characters such as Backspace.
                If Not Char.IsDigit(e.KeyChar) AndAlso Not (e.KeyChar = _numberFormat.NegativeSign) AndAlso Not (e.KeyChar = _numberFormat.NumberGroupSeparator) AndAlso Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                    Return
                End If
            Case eTextBoxDataType.Decimal
                ' Interdire la saisie de lettre
                If Not Char.IsDigit(e.KeyChar) AndAlso Not (e.KeyChar = _numberFormat.NegativeSign) AndAlso Not (e.KeyChar = _numberFormat.NumberDecimalSeparator) AndAlso Not (e.KeyChar = _numberFormat.NumberGroupSeparator) AndAlso Not Char.IsControl(e.KeyChar) Then
                    ' If the keypad decimal key produced a character the culture does not accept,
                    ' it becomes the culture's separator, e.g. '.' turns into ',' when
                    ' NumberDecimalSeparator is ",".
                    If _decimalPointPressed Then
                        e.KeyChar = CChar(_numberFormat.NumberDecimalSeparator)
                    Else
                        e.Handled = True
                        Return
                    End If
                End If

            Case eTextBoxDataType.String

            Case Else

        End Select

        ' Si un gestionnaire d'événements est associé à l'événement, on le lance
        RaiseEvent KeyPress(Me, e)
    End Sub

    Private Sub RaiseKeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerBox.KeyUp
        ' Up and Down key-ups are marked handled and never forwarded as KeyUp.
        Select Case e.KeyValue
            Case Keys.Down
                If e.KeyValue = Keys.Down Then
                    e.Handled = True
                    Exit Sub
                End If
            Case Keys.Up
                If e.KeyValue = Keys.Up Then
                    e.Handled = True
                    Exit Sub
                End If
        End Select

        RaiseEvent KeyUp(Me, e)
    End Sub

    Private Sub RaiseValidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles InnerBox.Validating
        Dim r As VSCancelEventArgs
        Dim message As Object = Nothing

        ' Cleared before every check and set again only in RaiseValidated, so it stays false while
        ' validation is failing.
        _dataEntryValidated = False

        ' In read-only mode nothing is checked, no Validating events are raised, and focus can
        ' always leave.
        If Not _readOnly Then
            'Permet le déclenchement de 'Cancel = True' suivant un test ...
            If Not f_Valider_Saisie(InnerBox.Text, message) Then
                e.Cancel = True
            Else
                ' Sinon, on déclenche la routine traitant l'événement Validating 
                '   associé au contrôle d'origine
                RaiseEvent Validating(Me, e)

                If e.Cancel Then Exit Sub

                ' Si l'on ne doit pas annuler l'événement courant, on déclenche la routine 
                ' traitant l'événement ValidatingValue associé au contrôle d'origine
                r = New VSCancelEventArgs(e.Cancel, message)
                RaiseEvent ValidatingValue(Me, r)
                e.Cancel = r.Cancel
            End If
        End If
    End Sub

    Private Sub RaiseValidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerBox.Validated
        _dataEntryValidated = True

        ' The text is parsed even in read-only mode; only the public Validated event depends on
        ' being editable.
        Call ParseText(InnerBox.Text)

        If Not _readOnly Then
            ' Si un gestionnaire d'événements est associé à l'événement, on le lance
            RaiseEvent Validated(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Maps DBNull from a binding to an empty string so the box shows nothing.
    ''' </summary>
    Private Sub ConvertNullToEmpty(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        If IsDBNull(e.Value) Then e.Value = ""

    End Sub

    Private Sub MyIntegerConvert(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' DBNull from the data source becomes 0, which then follows the zero display rule.
        If IsDBNull(e.Value) Then e.Value = 0
    End Sub

    Private Sub MyDecimalConvert(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        If IsDBNull(e.Value) Then e.Value = 0D
    End Sub

    ''' <summary>
    ''' Does nothing, so the value passes through the binding unchanged.
    ''' </summary>
    Private Sub IgnoreConvert(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
    End Sub

    Private Sub ParseValue(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' Empty text becomes 0 even when DesiredType is String, because this test runs before the
        ' type check. Otherwise the text is read as ParseNumber reads it.
        If e.Value = "" Then
            e.Value = 0
            Exit Sub
        End If

        ' With a String target the text is kept as typed; any other target type receives the
        ' number ParseNumber reads using _numberFormat.
        If e.DesiredType IsNot GetType(String) Then
            e.Value = ParseNumber(CStr(e.Value), _numberFormat)
        End If

    End Sub

End Class
