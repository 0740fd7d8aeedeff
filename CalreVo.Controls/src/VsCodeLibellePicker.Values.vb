' Binds the picker's text to a data column in one direction, converts between typed numeric values
' and the box text using clamping and zero-display rules, and resolves a typed code against a
' DataSet table to fill in the label, colour and validity state. The Object, Decimal and Double
' SetValue overloads all funnel into the Integer or Double versions, and the getters parse
' _BoxText back into numbers. SetCode, SetLibelle and Cancel all end in f_Afficher_Valeur. SetCode
' and LookupLabel share _lastCode, so Changement_Code fires only when the code differs from the
' last one seen and has passed validation.
Imports CalreVo.Data

Partial Public Class VsCodeLibellePicker
    Inherits UserControl


    ''' <summary>Permet de lier control à une source de donnée   </summary>
    ''' <param name="DataSource">La source de donnée </param>
    ''' <param name="DataMember">Le champs à lier sur le sources de donnée </param>
    Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' Formatting is enabled so the Format and Parse handlers run, and
        ' DataSourceUpdateMode.Never means edits in the control are never written back to the
        ' source. Only the data-to-control direction is live.
        _dataBinding = New Binding("Text", DataSource, DataMember, True, DataSourceUpdateMode.Never)
        Me.DataBindings.Add(_dataBinding)

        ' The handler pair depends on _dataType at the moment of binding, so the data type must be
        ' set before BindData is called. Changing the type afterwards does not swap the handlers.
        Select Case (Me._dataType)

            Case eTextBoxDataType.Integer

                AddHandler Me._dataBinding.Format, AddressOf FormatIntegerValue
                AddHandler Me._dataBinding.Parse, AddressOf ParseFormattedValue

            Case eTextBoxDataType.Decimal

                AddHandler Me._dataBinding.Format, AddressOf FormatDecimalValue
                AddHandler Me._dataBinding.Parse, AddressOf ParseBoundValue

            Case Else

                AddHandler Me._dataBinding.Format, AddressOf FormatNullAsEmpty
                AddHandler Me._dataBinding.Parse, AddressOf IgnoreConvert

        End Select
    End Sub


    ''' <summary>
    ''' A database null shows as zero, which then follows the zero display rule.
    ''' </summary>
    Private Sub FormatIntegerValue(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If IsDBNull(e.Value) Then e.Value = 0
    End Sub

    Private Sub FormatDecimalValue(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' Same null rule as the integer case, but the null becomes a Decimal zero so the bound
        ' value keeps a numeric type.
        If IsDBNull(e.Value) Then e.Value = 0D
    End Sub

    ''' <summary>
    ''' Both popup locations come from the same helper and differ only in which button's bounds are
    ''' passed.
    ''' </summary>
    Function Get_LeftPopUp_Location(ByVal FormSize As Size) As Point

        Return CalculatePopupLocation(FormSize, _leftButtonBounds)

    End Function

    Function Get_RightPopUp_Location(ByVal FormSize As Size) As Point

        Return CalculatePopupLocation(FormSize, _rightButtonBounds)

    End Function

    Sub SelectAll()
        ' The empty check makes selecting nothing a no-op.
        If (CodeTextBox.Text.Length > 0) Then
            CodeTextBox.SelectAll()
        End If
    End Sub

    Sub Copy()
        ' Copy and Cut act only on an existing selection, unlike OnCopyClick, which falls back to
        ' the whole text.
        If CodeTextBox.SelectionLength > 0 Then
            CodeTextBox.Copy()
        End If
    End Sub

    Sub Cut()
        If CodeTextBox.SelectionLength > 0 Then
            CodeTextBox.Cut()
        End If

    End Sub

    Sub Paste()

        ' A read-only picker ignores Paste, and a clipboard holding no text is ignored as well.
        If Not _readOnly Then
            If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                CodeTextBox.Paste()
            End If
        End If

    End Sub

    Private Sub OnCopyClick(ByVal sender As Object, ByVal e As EventArgs)

        ' With no selection the whole code is copied. The length checks avoid Clipboard.SetText,
        ' which throws on an empty string.
        If CodeTextBox.SelectionLength > 0 Then
            Clipboard.SetText(CodeTextBox.SelectedText)
        Else
            If CodeTextBox.TextLength > 0 Then
                Clipboard.SetText(CodeTextBox.Text)
            End If
        End If
    End Sub

    Sub Cancel()
        f_Afficher_Valeur()
    End Sub

    Sub SetNewWidth(ByVal p_Width As Integer)

        UpdateScaleFactors()

        ' UpdateScaleFactors runs first so _scaleX is current. For example, 200 with _scaleX of
        ' 1.25 gives a width of 250.
        Me.Width = CInt(p_Width * _scaleX)

    End Sub

#Region "Gestion de changement d'état"

    Private Overloads Sub SetValue(ByVal Value As Object)

        ' Any failed conversion, such as a non-numeric string, falls back to zero. Decimal-typed
        ' pickers convert through Double, not Decimal.
        Select Case (Me._dataType)
            Case eTextBoxDataType.Integer

                Try
                    SetValue(CInt(Value))
                Catch
                    SetValue(0)
                End Try

            Case eTextBoxDataType.Decimal

                Try
                    SetValue(CDbl(Value))
                Catch
                    SetValue(0R)
                End Try

            Case Else

                BoxText = Value.ToString

        End Select

    End Sub

    Public Overloads Sub SetValue(ByVal Value As Integer)

        Dim s As String

        ' Zero skips clamping, so it is shown as empty or as formatted zero even when _minValue is
        ' above zero.
        If Value = 0 Then

            'next, clear text at if ZeroEmpty is set
            If _zeroDisplay = eTextBoxZero.ZeroEmptyYes Then
                s = ""
            Else
                s = FormatLong(0)
            End If

        Else

            ' Non-zero values are clamped into range. For example, with a minimum of 1 and a
            ' maximum of 100, 250 displays as 100 and -5 displays as 1.
            If (Value < _minValue) Then
                Value = _minValue
            Else
                If (Value > _maxValue) Then
                    Value = _maxValue
                End If
            End If

            s = FormatLong(Value)

        End If

        ' BoxText is assigned only when the text actually changes, so repeating the same value
        ' does not rerun the property setter.
        If _BoxText <> s Then
            BoxText = s
        End If

    End Sub

    Public Overloads Sub SetValue(ByVal Value As Decimal)
        ' Routed through Double so that Decimal input follows the same zero, clamp and format
        ' rules.
        SetValue(CDbl(Value))
    End Sub

    Public Overloads Sub SetValue(ByVal Value As Double)
        Dim s As String

        ' Mirrors the Integer overload: zero bypasses the range check, and other values are
        ' clamped before formatting.
        If Value = 0 Then

            'next, clear text at if ZeroEmpty is set
            If _zeroDisplay = eTextBoxZero.ZeroEmptyYes Then
                s = ""
            Else
                s = FormatDouble(0.0)
            End If

        Else

            If (Value < _minValue) Then
                Value = _minValue
            Else
                If (Value > _maxValue) Then
                    Value = _maxValue
                End If
            End If

            s = FormatDouble(Value)

        End If

        If _BoxText <> s Then
            BoxText = s
        End If
    End Sub

    Private Function GetValue() As Object

        Select Case (Me._dataType)
            Case eTextBoxDataType.Integer
                Return Me.GetIntegerValue
            Case eTextBoxDataType.Decimal
                Return Me.GetDecimalValue
            Case Else
                Return _BoxText
        End Select

    End Function

    Public Function GetIntegerValue() As Integer

        Select Case True

            ' An empty or unset box reads as zero rather than failing.
            Case _BoxText Is Nothing, _BoxText.Length = 0

                'nothing is in the box so value is zero
                GetIntegerValue = 0

            Case Else

                Try
                    ' Leading signs and thousands separators of the current culture are accepted.
                    ' For example, "-1,234" reads as -1234 under a culture that uses a comma
                    ' separator, while decimals, overflow or other text fall back to zero.
                    GetIntegerValue = Integer.Parse(_BoxText, Globalization.NumberStyles.AllowLeadingSign Or _
                                                          Globalization.NumberStyles.AllowThousands)
                Catch
                    GetIntegerValue = 0
                End Try
        End Select

    End Function

    Public Function GetDecimalValue() As Decimal
        Dim d As Double

        ' The value comes from the Double parse of the box text, so it carries Double precision
        ' before it is narrowed.
        d = GetDoubleValue()

        Select Case True

            ' CDec throws outside the Decimal range, so such doubles are capped first.
            Case d > Decimal.MaxValue
                Return Decimal.MaxValue

            Case d < Decimal.MinValue
                Return Decimal.MinValue

            Case Else

                Return CDec(d)
        End Select
    End Function

    Public Function GetDoubleValue() As Double
        Return ParseDouble(_BoxText)
    End Function

#End Region


    ''' <summary> Définit le code de la zone </summary>
    ''' <param name="p_strCode">Le code </param>
    Sub SetCode(ByVal p_strCode As String)
        ' _lastCode is set to the new code before LookupLabel runs, so LookupLabel sees no
        ' difference and does not raise Changement_Code for a code set this way.
        Me._BoxText = p_strCode
        _lastCode = p_strCode
        CodeTextBox.Text = p_strCode
        LookupLabel()
        f_Afficher_Valeur()

    End Sub


    ''' <summary> Retourne code </summary>
    Function GetCode() As String

        ' Returns what the text box shows, which can differ from _BoxText after the user types.
        Return CodeTextBox.Text

    End Function

    Function GetLibelle() As String

        ' Reads the displayed label, not _labelText, so the result reflects what the display
        ' routine last wrote.
        Return LabelTextBox.Text

    End Function

    Sub SetLibelle(ByVal p_strlibelle As String)

        _labelText = p_strlibelle

        f_Afficher_Valeur()

    End Sub

    Sub SetCheck()
        'on vas te setter en etant checker
        SelectRadioButton.Checked = True
    End Sub

    Sub SetCouleur(ByVal p_Couleur As Color)

        ' The colour is accepted only for pickers that show a colour and are not selectable;
        ' otherwise the call does nothing. Refresh repaints immediately.
        If _afficheCouleur And Not _selectionnable Then

            'on change la couleur d'affichage du libelle
            _colorValue = p_Couleur
            Me.Refresh()

        End If

    End Sub

    ''' <summary>Rajouter une Option a la liste des options deroulant </summary>
    ''' <param name="p_intCode">Le code </param>
    ''' <param name="p_strLabel"> Le Libelle</param>
    ''' <param name="p_blnEtat">L'etat</param>
    ''' <param name="p_strFiltre">Filtre</param> 
    Function Ajoute_Option(ByVal p_intCode As Integer, _
                           ByVal p_strLabel As String, _
                           ByVal p_blnEtat As Boolean, _
                           Optional ByVal p_strFiltre As String = "", _
                           Optional ByVal p_strRelationFiltreLier As String = "", _
                           Optional ByVal p_strColonneLier As String = "", _
                           Optional ByVal p_strFiltreLier As String = "") As Boolean


        ' The optional filter arguments are not stored in order: the filter goes to SecondText,
        ' the relation to ThirdText, the column to FourthText and the linked filter to FifthText.
        Dim Option_Callero As New CodeEntry

        With Option_Callero

            .FirstText = p_strLabel
            .SecondText = p_strFiltre
            .FifthText = p_strFiltreLier
            .ThirdText = p_strRelationFiltreLier
            .Flag = p_blnEtat
            .FourthText = p_strColonneLier
            .Code = p_intCode

        End With

        ' Removing the entry first means adding an existing code replaces its entry rather than
        ' duplicating the key. The function always returns True.
        If Me._codeOptions.ContainsKey(p_intCode) Then
            Me._codeOptions.Remove(p_intCode)
        End If

        Me._codeOptions.Add(p_intCode, Option_Callero)

        Return True

    End Function

    ''' <summary>Supprimmer une Option de la liste des options deroulant </summary>
    ''' <param name="p_intCode">Le code</param>
    Sub SupprimmeOption(ByVal p_intCode As Integer)
        ' A code of -1 clears every option. Any other code removes only its own entry, and unknown
        ' codes are ignored.
        Select Case p_intCode
            Case -1
                Me._codeOptions.Clear()
            Case Else
                If Me._codeOptions.ContainsKey(p_intCode) Then
                    Me._codeOptions.Remove(p_intCode)
                End If
        End Select
    End Sub

    ''' <summary>Supprimmer un Filtre de la liste de filtre </summary>
    ''' <param name="p_intCode">Le code</param>
    Sub SupprimmeFiltre(ByVal p_intCode As Integer)
        ' Same -1 convention as SupprimmeOption, applied to the cached items.
        Select Case p_intCode
            Case -1
                Me._cachedItems.Clear()
            Case Else
                If Me._cachedItems.ContainsKey(p_intCode) Then
                    Me._cachedItems.Remove(p_intCode)
                End If
        End Select
    End Sub

    Private Sub LookupLabel()

        Dim Recherche_Filtre_Master As String = ""

        'on verifie si on a un code .... 
        If CodeTextBox.Text.Trim.Length > 0 AndAlso _dataSet IsNot Nothing Then

            'on fait le filtre de select du datset  
            If Me._baseFilter.Trim.Length > 0 Then
                ' Builds a DataTable.Select expression. For example, a base filter "ACTIF = 1"
                ' with column CODE and text " 12 " yields "ACTIF = 1 AND CODE = " followed by
                ' PrepareString("12").
                Recherche_Filtre_Master = Me._baseFilter & " AND " & _codeColumnName & " = " & Me.PrepareString(CodeTextBox.Text.Trim)
            Else
                Recherche_Filtre_Master = "" & _codeColumnName & " = " & Me.PrepareString(CodeTextBox.Text.Trim)
            End If

            Dim dtrRowSelect As DataRow() 'data row selectioner

            dtrRowSelect = Me._dataSet.Tables(_tableName).Select(Recherche_Filtre_Master) 'selection

            'les champs sont ils bien rempli ? 
            Select Case dtrRowSelect.Length

                ' An unknown code marks the picker invalid, shows a salmon background, clears the
                ' label and disables the left button.
                Case Is = 0 'non

                    _hasCustomValidation = False
                    Me.BoxBackColor = System.Drawing.Color.Salmon
                    Me._labelText = String.Empty
                    LabelTextBox.Text = String.Empty
                    _leftButtonEnabled = False

                Case Else 'yes

                    '1 on recupère la couleur 
                    Try

                        ' Only the first matching row is used. A colour value that is null or not
                        ' numeric falls back to black.
                        Me._colorValue = System.Drawing.Color.FromArgb(Convert.ToInt32(dtrRowSelect(0).Item(_colorColumn)))

                    Catch ex As Exception

                        Me._colorValue = System.Drawing.Color.Black

                    End Try

                    ' With no label column configured, the label keeps its previous text even
                    ' though the code matched.
                    If Me._labelColumnName.Trim.Length > 0 Then

                        'le libelle
                        Me._labelText = Convert.ToString(dtrRowSelect(0).Item(_labelColumnName))

                        LabelTextBox.Text = Me._labelText

                    End If

                    Me.BoxBackColor = System.Drawing.Color.White
                    _hasCustomValidation = True
                    _leftButtonEnabled = True

            End Select

        Else

            ' An empty code, or no DataSet, resets an editable picker to a valid, blank state. A
            ' read-only picker keeps its colour, label and validity, and only the left button is
            ' disabled.
            Select Case _readOnly

                Case False

                    Me.BoxBackColor = System.Drawing.Color.White
                    _hasCustomValidation = True
                    Me._labelText = String.Empty
                    LabelTextBox.Text = String.Empty

                Case True

            End Select

            _leftButtonEnabled = False

        End If

        ' _lastCode is updated even when validation failed. So after an invalid "99", a later
        ' valid "12" still differs from the last code and fires the event.
        If _lastCode <> CodeTextBox.Text AndAlso _hasCustomValidation Then

            RaiseEvent Changement_Code(Me, EventArgs.Empty)

        End If

        _lastCode = CodeTextBox.Text


        ' Invalidate followed by Refresh forces an immediate repaint of the new colour and state.
        Me.Invalidate()
        Me.Refresh()

    End Sub

End Class
