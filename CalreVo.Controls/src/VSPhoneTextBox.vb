' Phone-number entry box: once a country table is assigned, it splits the typed text into a
' calling code, a national part and an optional extension after "/", looks the code up in the
' table, lays the national digits out in that country's pattern and turns the text red when the
' digit count falls outside the row's bounds. The current country lives in the _CountryCode,
' _CallingCode, _PhoneFormatDigits and length fields. SetDefaultLangageInfos fills them by country
' code and LangageInfosAreSelected by calling code, and both clear them first. f_Afficher_Valeur
' drives the parse through FindLangageInfos, and the right button opens a sorted country list
' whose choice reloads those fields and rewrites the code in front of the number. Without a table
' every check is off and the text is shown as it stands.
Imports System.ComponentModel

Partial Public Class VSPhoneTextBox
    Inherits VSTextBox
#Region " FIELDS &  PROBRIETES "
    ''' <summary>
    ''' Country used when the text carries no recognisable calling code; its row is loaded only if a
    ''' table is already set.
    ''' </summary>
    Private _DefaultCountryCode As String = "FR"
    Private _CountryCode As String = ""
    Private _CallingCode As String = ""
    ''' <summary>
    ''' Layout pattern from the table row: "X" takes the next digit, a digit is written as it is
    ''' (and absorbs a matching typed digit), anything else is copied, and a lone "x" means digits
    ''' follow an "x" unformatted.
    ''' </summary>
    Private _PhoneFormatDigits As String = ""
    ''' <summary>
    ''' Read in f_Afficher_Valeur as bounds on the national digit count: _NationalLen is a minimum
    ''' and _CallingCodeLen a maximum, and zero switches either one off.
    ''' </summary>
    Private _NationalLen As Integer = 0
    Private _CallingCodeLen As Integer = 0
    Private _CountryTable As DataTable
    ''' <summary>
    ''' True exactly when a country table is set; parsing, lookups, length colouring and the country
    ''' list are all skipped while it is False.
    ''' </summary>
    Private _CheckLengthAndCountry As Boolean = False
    ''' <summary>
    ''' Popup of the country list, kept in a field so the double-click and key handlers can set its
    ''' DialogResult; ShowCountriesList replaces it on each call.
    ''' </summary>
    Private _BoxTextParentForm As System.Windows.Forms.Form = New System.Windows.Forms.Form

    ''' <summary>
    ''' Caption of the country list, shared by every instance.
    ''' </summary>
    Private Shared _Txt_Indicatifs As String = "Sélection de l'indicatif pays :"

    Public Sub New()
        ' The country button stays off until CountryTable gets a table; the 25-character limit
        ' also caps the formatted text in f_Afficher_Valeur.
        Me.RbtnEnabled = False
        Me.MaxLength = 25
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Txt_Indicatifs() As String
        Get
            Return _Txt_Indicatifs
        End Get
        Set(ByVal value As String)
            _Txt_Indicatifs = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CountryTable() As DataTable
        Get
            Return _CountryTable
        End Get
        Set(ByVal value As DataTable)
            ' Assigning a table loads no country: _CallingCode is filled only once
            ' DefaultCountryCode is set, a country is picked or text is formatted.
            _CountryTable = value
            If value Is Nothing = False Then
                _CheckLengthAndCountry = True
                Me.RbtnEnabled = True
            Else
                _CheckLengthAndCountry = False
                Me.RbtnEnabled = False
            End If
        End Set
    End Property

    <Category("Box"), DefaultValue("FR"), Description("Code pays par défaut si le champ est vide.")> _
    Public Property DefaultCountryCode() As String
        Get
            Return _DefaultCountryCode
        End Get
        Set(ByVal value As String)
            ' Null or empty falls back to "FR". The lookup below fills the fields only if a table
            ' is already set; otherwise they are just cleared.
            If String.IsNullOrEmpty(value) Then
                _DefaultCountryCode = ("FR")
            Else
                _DefaultCountryCode = value
            End If
            SetDefaultLangageInfos(_DefaultCountryCode)
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Reads the country table (code, name, callingCode, phoneFormat, nationalLen, callingCodeLen) from
    ''' an XML file, keyed on "code" as SetDefaultLangageInfos looks it up. Nothing when the file is
    ''' missing or unreadable, which leaves the country checks off.
    ''' </summary>
    Public Shared Function LoadCountryTable(ByVal p_Path As String) As DataTable
        If Not IO.File.Exists(p_Path) Then Return Nothing
        Try
            Dim ds As New DataSet()
            ds.ReadXml(p_Path)
            If ds.Tables.Count = 0 OrElse Not ds.Tables(0).Columns.Contains("code") Then Return Nothing
            Dim dt As DataTable = ds.Tables(0)
            ' The primary key lets Rows.Find in SetDefaultLangageInfos look rows up by code;
            ' duplicate codes make this assignment throw, and the Catch turns that into Nothing.
            dt.PrimaryKey = New DataColumn() {dt.Columns("code")}
            Return dt
        Catch
            Return Nothing
        End Try
    End Function
    Private Sub ShowCountriesList()
        If _CheckLengthAndCountry = True Then
            ' Items are added in the view's name order, so the list's SelectedIndex can later
            ' index tmpDataView directly.
            Dim tmpDataView As New DataView(_CountryTable)
            Dim lstBox As ListBox
            Dim selIndex As Integer
            Dim lstCtrl As ListBox

            Dim frm As Form

            tmpDataView.Sort = "name"

            lstCtrl = New ListBox
            lstBox = lstCtrl
            lstBox.Dock = DockStyle.Fill
            lstBox.BorderStyle = BorderStyle.None
            lstBox.BackColor = Color.LightYellow
            For Each dRv As DataRowView In tmpDataView
                selIndex = lstBox.Items.Add(dRv.Row("name") & " (+" & dRv.Row("callingCode") & ")")
                ' Only the first row, by name, whose calling code equals the loaded one is
                ' preselected, and none when the box is empty, so countries sharing a code select
                ' the first one alphabetically.
                If lstBox.SelectedIndex = -1 Then
                    If String.IsNullOrEmpty(_BoxText) Then
                    ElseIf String.IsNullOrEmpty(_CallingCode) = False Then
                        If dRv.Row("callingCode") = _CallingCode Then
                            lstBox.SelectedIndex = selIndex
                        End If
                    End If
                End If
            Next
            lstBox = Nothing

            AddHandler lstCtrl.DoubleClick, AddressOf StkLstDoubleClick
            _BoxTextParentForm = New Windows.Forms.Form
            frm = _BoxTextParentForm
            frm.Text = _Txt_Indicatifs
            frm.ShowInTaskbar = False
            frm.StartPosition = FormStartPosition.Manual
            frm.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            ' KeyPreview routes Enter, Space and Escape pressed in the list to
            ' BoxTextParentForm_KeyDown, which closes the modal dialog by setting its
            ' DialogResult.
            frm.KeyPreview = True
            frm.BackColor = Color.LightYellow
            frm.Controls.Add(lstCtrl)
            frm.ClientSize = New System.Drawing.Size(199, 155)
            frm.MaximumSize = frm.Size
            frm.Location = Get_RightPopUp_Location(frm.Size)
            AddHandler _BoxTextParentForm.KeyDown, AddressOf BoxTextParentForm_KeyDown

            ' Cancel, or OK with nothing selected, leaves the country and the text unchanged.
            If frm.ShowDialog() = DialogResult.OK AndAlso lstCtrl.SelectedIndex > -1 Then
                ' Loads the picked row by code, then swaps the text's leading "+code" for the new
                ' one and revalidates any typed number.
                SetDefaultLangageInfos(tmpDataView(lstCtrl.SelectedIndex).Row("code"))
                ShowCallingCode()
                If _BoxText.Length > 0 Then
                    Me.Validate()
                End If
                ' Caret goes to the end so typing continues after the calling code.
                Me.InnerBox.Focus()
                Me.InnerBox.SelectionStart = InnerBox.Text.Length
                Me.InnerBox.SelectionLength = 0
            End If
            lstCtrl.Dispose()
            frm.Dispose()
            frm = Nothing

        End If
    End Sub

    Private Sub StkLstDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Setting DialogResult on a form shown with ShowDialog closes it and makes ShowDialog
        ' return that value.
        _BoxTextParentForm.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BoxTextParentForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Enter and Space accept the highlighted country and Escape cancels; other keys go on to
        ' the list.
        Select Case e.KeyCode
            Case Keys.Escape
                _BoxTextParentForm.DialogResult = Windows.Forms.DialogResult.Cancel
            Case Else
                If e.KeyCode = Keys.Enter Then
                    _BoxTextParentForm.DialogResult = Windows.Forms.DialogResult.OK
                ElseIf e.KeyCode = Keys.Space Then
                    _BoxTextParentForm.DialogResult = Windows.Forms.DialogResult.OK
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes the current calling code, as "+33 ", in front of the number typed, in place of the
    ''' code the text started with.
    ''' </summary>
    Private Sub ShowCallingCode()
        ' Nothing is written when no country is loaded.
        If String.IsNullOrEmpty(_CallingCode) Then Exit Sub
        Dim number As String = Me.InnerBox.Text.Trim
        ' Only a leading "+" group is replaced, up to the first space: with calling code 33, "+44
        ' 20 7946" becomes "+33 20 7946", and "+44" with no space becomes "+33 ". Text without "+"
        ' is kept whole behind the new code.
        If number.StartsWith("+") Then
            Dim sepIndex As Integer = number.IndexOf(" "c)
            number = If(sepIndex > -1, number.Substring(sepIndex + 1).TrimStart, "")
        End If
        Me.InnerBox.Text = "+" & _CallingCode & " " & number
    End Sub

    Private Sub ResetLangageInfos()
        _CountryCode = ""
        _CallingCode = ""
        _PhoneFormatDigits = ""
        _NationalLen = 0
        _CallingCodeLen = 0
    End Sub

    ''' <summary>
    ''' Looks the row up by country code; Rows.Find needs the table's primary key on "code", as
    ''' LoadCountryTable sets it. An unknown code leaves every field cleared.
    ''' </summary>
    Private Sub SetDefaultLangageInfos(ByVal countryCode As String)
        ResetLangageInfos()
        If _CheckLengthAndCountry = False OrElse String.IsNullOrEmpty(countryCode) Then
        Else
            Dim tmpRow As DataRow
            tmpRow = _CountryTable.Rows.Find(countryCode)
            If tmpRow Is Nothing = False Then
                _CountryCode = countryCode
                _CallingCode = tmpRow.Item("callingCode")
                _PhoneFormatDigits = tmpRow.Item("phoneFormat")
                _NationalLen = tmpRow.Item("nationalLen")
                _CallingCodeLen = tmpRow.Item("callingCodeLen")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects a country by calling code and returns whether any row has it. Rows are scanned in
    ''' table order: the first match with a non-empty phoneFormat wins, otherwise the last match
    ''' stays loaded. The fields are cleared first, so a failed call leaves no country selected.
    ''' </summary>
    Private Function LangageInfosAreSelected(ByVal callingCode As String) As Boolean
        Dim tmpResult As Boolean
        Dim tmpRow As DataRow

        tmpResult = False
        ResetLangageInfos()

        If _CheckLengthAndCountry = False OrElse String.IsNullOrEmpty(callingCode) Then
        Else
            For Each tmpRow In _CountryTable.Rows
                If tmpRow.Item("callingCode") = callingCode Then
                    _CountryCode = tmpRow.Item("code")
                    _CallingCode = tmpRow.Item("callingCode")
                    _PhoneFormatDigits = tmpRow.Item("phoneFormat")
                    _NationalLen = tmpRow.Item("nationalLen")
                    _CallingCodeLen = tmpRow.Item("callingCodeLen")
                    tmpResult = True
                    If String.IsNullOrEmpty(_PhoneFormatDigits) = False Then GoTo FindLangageInfos_Exit
                End If
            Next
FindLangageInfos_Exit:
        End If
        Return tmpResult
    End Function

    ''' <summary>
    ''' Splits raw text into calling code, national part and the digits of an extension after the
    ''' last "/". Returns False for empty text, a bare "+" or "00", and text with no international
    ''' prefix that does not start with the loaded calling code. In that last case nationalText
    ''' holds all the text. True with an empty callingCode means no table row matched, and the
    ''' country fields are then left cleared.
    ''' </summary>
    Private Function FindLangageInfos(ByVal boxTextNormalized As String, ByRef callingCode As String, ByRef nationalText As String, ByRef extenToAdd As String) As Boolean
        Dim tmpText As String = ""
        Dim sepIndex As Integer
        Dim digitCount As Integer
        Dim exten_I As Integer
        Dim char_I As Integer

        callingCode = ""
        nationalText = ""
        extenToAdd = ""
        boxTextNormalized = boxTextNormalized.Trim
        If String.IsNullOrEmpty(boxTextNormalized) Then
            Return False
        End If

        ' A trailing "/" is simply dropped; otherwise only digits after the last "/" are kept, so
        ' "0123/ext 45" gives extension "45" and text "0123".
        sepIndex = boxTextNormalized.LastIndexOf("/"c)
        If sepIndex = boxTextNormalized.Length - 1 Then
            boxTextNormalized = boxTextNormalized.Substring(0, sepIndex).Trim
        ElseIf sepIndex > -1 Then
            For exten_I = sepIndex + 1 To boxTextNormalized.Length - 1
                If Char.IsDigit(boxTextNormalized.Chars(exten_I)) Then
                    extenToAdd = extenToAdd & boxTextNormalized.Chars(exten_I)
                End If
            Next
            boxTextNormalized = boxTextNormalized.Substring(0, sepIndex).Trim
        End If
        If boxTextNormalized = "+" OrElse boxTextNormalized = "00" Then
            Return False
        End If
        ' A leading "(" not followed by "+" is read as an international prefix: "(33) 1 23"
        ' becomes "+33) 1 23".
        If boxTextNormalized.StartsWith("(") Then
            If boxTextNormalized.StartsWith("(+") = False AndAlso boxTextNormalized.Length > 1 Then
                boxTextNormalized = "+" & boxTextNormalized.Substring(1)
            End If
        End If
        ' "0033 1 23" becomes "+33 1 23". When the third character is not a digit, as in "00 33
        ' 1", it is dropped too, giving "+33 1". Text of three characters or fewer is left as it
        ' is.
        If boxTextNormalized.StartsWith("00") AndAlso boxTextNormalized.Length > 3 Then
            If Char.IsDigit(boxTextNormalized.Chars(2)) Then
                boxTextNormalized = "+" & boxTextNormalized.Substring(2)
            Else
                boxTextNormalized = "+" & boxTextNormalized.Substring(3)
            End If
        End If

        ' Keeps digits and "+". The first other character after at most three digits ends the
        ' calling code: it becomes one space and the rest is copied unchanged, so "+33-1 23" gives
        ' "+33 1 23". After more than three digits such characters are kept and scanning goes on.
        ' A non-digit at index 0, like the "(" of "(+33)", is dropped.
        digitCount = 0
        tmpText = ""
        For char_I = 0 To boxTextNormalized.Length - 1
            If Char.IsDigit(boxTextNormalized.Chars(char_I)) Then
                tmpText = tmpText & boxTextNormalized.Chars(char_I)
                digitCount = digitCount + 1
            ElseIf boxTextNormalized.Chars(char_I) = "+" Then
                tmpText = tmpText & boxTextNormalized.Chars(char_I)
            ElseIf char_I > 0 Then
                If digitCount > 3 Then
                    tmpText = tmpText & boxTextNormalized.Chars(char_I)
                Else
                    tmpText = tmpText & " "
                    If char_I + 1 < boxTextNormalized.Length Then
                        tmpText = tmpText & boxTextNormalized.Substring(char_I + 1)
                    End If
                    Exit For
                End If
            End If
        Next

        ' Without "+", the text has a code only if it starts with the loaded calling code: with 33
        ' loaded, "33612..." gives national "612...", while "0612..." returns False.
        If tmpText.StartsWith("+") Then
            tmpText = tmpText.Substring(1).TrimStart
        Else
            If _CallingCode.Length > 0 AndAlso tmpText.StartsWith(_CallingCode) Then
                callingCode = _CallingCode
                nationalText = tmpText.Substring(_CallingCode.Length)
                Return True
            End If
            callingCode = ""
            nationalText = tmpText
            Return False
        End If

        ' The part before the separator is tried whole, then as its first 1, 2 and 3 digits, with
        ' the leftover digits moved to the national part. With only 33 in the table, "3361 2345"
        ' tries 3361, then 3, then 33, giving national "612345".
        sepIndex = tmpText.IndexOf(" ")
        If sepIndex > -1 Then
            callingCode = tmpText.Substring(0, sepIndex)
            nationalText = tmpText.Substring(sepIndex).TrimStart
            If LangageInfosAreSelected(callingCode) Then
                Return True
            End If
            If callingCode.Length > 1 AndAlso LangageInfosAreSelected(callingCode.Substring(0, 1)) Then
                nationalText = callingCode.Substring(1) & nationalText
                callingCode = callingCode.Substring(0, 1)
                Return True
            End If
            If callingCode.Length > 2 AndAlso LangageInfosAreSelected(callingCode.Substring(0, 2)) Then
                nationalText = callingCode.Substring(2) & nationalText
                callingCode = callingCode.Substring(0, 2)
                Return True
            End If
            If callingCode.Length > 3 AndAlso LangageInfosAreSelected(callingCode.Substring(0, 3)) Then
                nationalText = callingCode.Substring(3) & nationalText
                callingCode = callingCode.Substring(0, 3)
                Return True
            End If
            ' No prefix matched, so the whole text, code included, is treated as national.
            callingCode = ""
            nationalText = tmpText
            Return True
        End If

        ' Four digits or fewer with no separator are all taken as a code with an empty national
        ' part, which makes f_Afficher_Valeur clear the box.
        If tmpText.Length < 5 Then
            callingCode = tmpText
            nationalText = ""
            Return True
        End If
        ' Otherwise the shortest prefix of 1, 2 or 3 digits found in the table wins: "33612345678"
        ' tries "3", then "33", giving national "612345678".
        If LangageInfosAreSelected(tmpText.Substring(0, 1)) Then
            callingCode = tmpText.Substring(0, 1)
            nationalText = tmpText.Substring(1)
            Return True
        End If
        If LangageInfosAreSelected(tmpText.Substring(0, 2)) Then
            callingCode = tmpText.Substring(0, 2)
            nationalText = tmpText.Substring(2)
            Return True
        End If
        If LangageInfosAreSelected(tmpText.Substring(0, 3)) Then
            callingCode = tmpText.Substring(0, 3)
            nationalText = tmpText.Substring(3)
            Return True
        End If
        callingCode = ""
        nationalText = tmpText
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the displayed text from _BoxText: picks the country, formats the national digits,
    ''' chooses the colour and writes the result to both InnerBox.Text and BoxText.
    ''' </summary>
    Protected Overrides Sub f_Afficher_Valeur()
        ' Guards against re-entry while this method assigns InnerBox.Text and BoxText; each exit
        ' path resets it.
        Static enFormatage As Boolean = False
        Dim externToAdd As String
        Dim txtCountryCode As String
        Dim boxTextFormated As String
        Dim PrefixeToDetect As Boolean
        Dim phoneNum_I, phoneNum_II As Integer
        Dim phoneNum_Digits As String
        Dim nationalNum As String
        Dim phoneFormat_I As Integer

        boxTextFormated = ""
        txtCountryCode = ""
        externToAdd = ""
        nationalNum = ""
        phoneNum_Digits = ""

        If enFormatage = False Then
            enFormatage = True
            If String.IsNullOrEmpty(_BoxText) OrElse IsDBNull(_BoxText) = True Then
                Me.InnerBox.Text = ("")
                Me.BoxForeColor = Color.Black
                enFormatage = False
                Exit Sub
            ElseIf _CheckLengthAndCountry = False Then
                Me.InnerBox.Text = _BoxText
                Me.BoxForeColor = Color.Black
                enFormatage = False
                Exit Sub
            End If
            ' Unparsed text falls back to the default country and its calling code; a parsed code
            ' other than the loaded one selects that country by calling code.
            If FindLangageInfos(_BoxText, txtCountryCode, nationalNum, externToAdd) = False Then
                If _CountryCode = _DefaultCountryCode Then
                Else
                    SetDefaultLangageInfos(_DefaultCountryCode)
                End If
                txtCountryCode = _CallingCode
            Else
                If (txtCountryCode.Length > 0) AndAlso txtCountryCode <> _CallingCode Then
                    LangageInfosAreSelected(txtCountryCode)
                End If
            End If
            ' An empty national part clears both the display and BoxText, so a calling code typed
            ' on its own is discarded.
            If String.IsNullOrEmpty(nationalNum) Then
                Me.InnerBox.Text = ""
                Me.BoxText = ""
                Me.BoxForeColor = Color.Black
                enFormatage = False
                Exit Sub
            End If

            ' Without a pattern, digits, spaces and dots are copied, and a "+" only at the very
            ' start, which then allows one following "/". All else is dropped. The text is shown
            ' black with no length check, and BoxText is not rewritten.
            If String.IsNullOrEmpty(_PhoneFormatDigits) Then
                If String.IsNullOrEmpty(txtCountryCode) = False Then
                    ' The code is written as "(+33 " with no closing bracket, a form
                    ' FindLangageInfos reads back as a calling code.
                    boxTextFormated = "(+" & txtCountryCode & (" ")
                End If
                PrefixeToDetect = False
                For phoneNum_I = 0 To nationalNum.Length - 1
                    If Char.IsDigit(nationalNum.Chars(phoneNum_I)) OrElse nationalNum.Chars(phoneNum_I) = (" ") OrElse nationalNum.Chars(phoneNum_I) = (".") Then
                        boxTextFormated = boxTextFormated & nationalNum.Chars(phoneNum_I)
                    ElseIf nationalNum.Chars(phoneNum_I) = ("+") And phoneNum_I = 0 Then
                        boxTextFormated = boxTextFormated & nationalNum.Chars(phoneNum_I)
                        PrefixeToDetect = True
                    ElseIf nationalNum.Chars(phoneNum_I) = ("/") Then
                        If PrefixeToDetect = True Then
                            boxTextFormated = boxTextFormated & nationalNum.Chars(phoneNum_I)
                            PrefixeToDetect = False
                        End If
                    End If
                Next
                If externToAdd.Length > 0 Then
                    boxTextFormated = boxTextFormated & ("  ") & externToAdd
                End If
                Me.InnerBox.Text = boxTextFormated
                Me.BoxForeColor = Color.Black
                enFormatage = False
                Exit Sub
            End If

            If String.IsNullOrEmpty(txtCountryCode) = False Then
                boxTextFormated = "(+" & txtCountryCode & (" ")
            End If
            For phoneNum_I = 0 To nationalNum.Length - 1
                If Char.IsDigit(nationalNum.Chars(phoneNum_I)) Then
                    phoneNum_Digits = phoneNum_Digits & nationalNum.Chars(phoneNum_I)
                End If
            Next
            ' For an "x" pattern, a leading "x" or space is removed from the national part, then
            ' "x" is written followed by its digits, spaces and dots unformatted.
            If _PhoneFormatDigits.Trim = ("x") Then
                If nationalNum.StartsWith("x") Then
                    nationalNum = nationalNum.Substring(1).Trim
                ElseIf nationalNum.StartsWith(" ") Then
                    nationalNum = nationalNum.Substring(1).Trim
                End If
                boxTextFormated = boxTextFormated & ("x")
                For phoneNum_I = 0 To nationalNum.Length - 1
                    If Char.IsDigit(nationalNum.Chars(phoneNum_I)) OrElse nationalNum.Chars(phoneNum_I) = (" ") OrElse nationalNum.Chars(phoneNum_I) = (".") Then
                        boxTextFormated = boxTextFormated & nationalNum.Chars(phoneNum_I)
                    End If
                Next
            Else
                ' Walks the pattern once, with phoneNum_I on the last digit used. With pattern "0X
                ' XX XX XX XX", digits "612345678" give "06 12 34 56 78": the literal 0 does not
                ' match the 6 and consumes nothing. "0612345678" gives the same text because the
                ' typed 0 matches and is consumed. Literals are still written once the digits run
                ' out.
                phoneNum_I = -1
                phoneNum_II = phoneNum_Digits.Length
                For phoneFormat_I = 0 To _PhoneFormatDigits.Length - 1
                    If _PhoneFormatDigits.Chars(phoneFormat_I) = ("X") Then
                        If phoneNum_I < phoneNum_II - 1 Then
                            phoneNum_I = phoneNum_I + 1
                            boxTextFormated = boxTextFormated & phoneNum_Digits.Chars(phoneNum_I)
                        End If
                    ElseIf Char.IsDigit(_PhoneFormatDigits.Chars(phoneFormat_I)) Then
                        If phoneNum_I < phoneNum_II - 1 AndAlso phoneNum_Digits.Chars(phoneNum_I + 1) = _PhoneFormatDigits.Chars(phoneFormat_I) Then phoneNum_I = phoneNum_I + 1
                        boxTextFormated = boxTextFormated & _PhoneFormatDigits.Chars(phoneFormat_I)
                    Else
                        boxTextFormated = boxTextFormated & _PhoneFormatDigits.Chars(phoneFormat_I)
                    End If
                Next
                ' Digits the pattern has no room for are appended after a space.
                If phoneNum_I < phoneNum_II - 1 Then boxTextFormated = boxTextFormated & (" ") & phoneNum_Digits.Substring(phoneNum_I + 1)
            End If
            If externToAdd.Length > 0 Then
                boxTextFormated = boxTextFormated & ("  ") & externToAdd
            End If

            ' Only national digits count, not the code or the extension: with nationalLen 9 and
            ' callingCodeLen 10, 8 or 11 digits turn red, while 9 or 10 stay black.
            If _NationalLen = 0 OrElse phoneNum_Digits.Length >= _NationalLen Then
                If _CallingCodeLen = 0 OrElse phoneNum_Digits.Length <= _CallingCodeLen Then
                    Me.BoxForeColor = Color.Black
                    GoTo BoxText_Changed
                End If
            End If
            Me.BoxForeColor = Color.Red
BoxText_Changed:
            ' Cutting to MaxLength happens after the colour is chosen, so the length check sees
            ' every digit even when some are not shown.
            If boxTextFormated.Length > Me.MaxLength Then
                boxTextFormated = boxTextFormated.Remove(Me.MaxLength)
            End If
            Me.InnerBox.Text = boxTextFormated
            Me.BoxText = boxTextFormated
            enFormatage = False
        End If
    End Sub

    ''' <summary>
    ''' Public way to reformat on demand with the current table and country.
    ''' </summary>
    Public Sub Format()
        f_Afficher_Valeur()
    End Sub


    ''' <summary>
    ''' On entering a blank, editable box with checks on, writes the loaded calling code, such as
    ''' "+33 ", and puts the caret after it.
    ''' </summary>
    Protected Overrides Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.Enter
        If _CheckLengthAndCountry = False OrElse Me.ReadOnly = True OrElse _BoxText Is Nothing = True Then
        Else
            If IsDBNull(_BoxText) = True Then _BoxText = ("")
            If _BoxText.Trim.Length = 0 Then
                ShowCallingCode()
                Me.InnerBox.SelectionStart = InnerBox.Text.Length
                Me.InnerBox.SelectionLength = 0
            End If
        End If
        MyBase.TextBox1_Enter(sender, e)
    End Sub

    Protected Overrides Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles InnerBox.KeyPress
        ' Digits, space, the characters ( ) + . - / and control keys such as Backspace reach the
        ' base handler; any other character is swallowed and the base handler is skipped.
        If Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ChrW(Keys.Space) Then
        Else
            Select Case e.KeyChar
                Case "("c, ")"c, "+"c, "."c, "-"c, "/"c
                Case Else
                    If Char.IsControl(e.KeyChar) = False Then
                        e.Handled = True
                        Exit Sub
                    End If
            End Select
        End If
        MyBase.TextBox1_KeyPress(sender, e)
    End Sub

    ''' <summary>
    ''' Empty override: the base implementation is not called for this box's text changes.
    ''' </summary>
    Protected Overrides Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InnerBox.TextChanged
    End Sub
    ''' <summary>
    ''' Validate runs before the list is built, and the list reads _BoxText and _CallingCode to
    ''' choose its preselected row.
    ''' </summary>
    Private Sub StkBtn_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles Me.RightButtonClick
        Me.Validate()
        ShowCountriesList()
    End Sub
End Class
