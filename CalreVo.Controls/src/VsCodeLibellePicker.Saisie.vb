Imports System.ComponentModel

Partial Public Class VsCodeLibellePicker
    Inherits System.Windows.Forms.UserControl

#Region "Champs"

    '''''''''''''''''
    ' DISPOSITION

    '''''''''''''''''
    ' ELEMENTS

#End Region

#Region "Evènements"

    Private _clickHandler As EventHandler

#End Region

#Region "Gestion du string entré dans le champ texte selon le type"

    ''' <summary>Formate la chaine selon le type entier et met à jour la valeur si elle a changé.</summary>
    ''' <param name="p_texte">La chaine à formater</param>
    Private Sub g_Verifier_Caractere_Autorise_Integer(ByVal p_texte As String)
        Dim t_Valeur As Long
        Dim t_ValeurFormatee As String
        ' Only with ZeroNoHide does an empty entry stay empty. In every other zero mode, empty
        ' text goes through ParseLong and FormatLong like any other text.
        If _zeroDisplay = eTextBoxZero.ZeroNoHide Then
            If p_texte.Length = 0 Then
                t_ValeurFormatee = ""
            Else
                t_Valeur = ParseLong(p_texte)
                t_ValeurFormatee = FormatLong(t_Valeur)
            End If
        Else
            t_Valeur = ParseLong(p_texte)
            t_ValeurFormatee = FormatLong(t_Valeur)
        End If
        ' Assigning BoxText re-renders the control and writes to the binding, so an unchanged
        ' value is not assigned again.
        If _BoxText = t_ValeurFormatee Then Exit Sub
        BoxText = t_ValeurFormatee
    End Sub
    ''' <summary>Formate la chaine selon le type décimal et met à jour la valeur si elle a changé.</summary>
    ''' <param name="p_texte">La chaine à formater</param>
    Private Sub g_Verifier_Caractere_Autorise_Decimal(ByVal p_texte As String)
        Dim t_Valeur As Double
        Dim t_ValeurFormatee As String
        ' Only with ZeroNoHide does an empty entry stay empty. In every other zero mode, empty
        ' text goes through ParseDouble and FormatDouble.
        If _zeroDisplay = eTextBoxZero.ZeroNoHide Then
            If p_texte.Length = 0 Then
                t_ValeurFormatee = ""
            Else
                t_Valeur = ParseDouble(p_texte)
                t_ValeurFormatee = FormatDouble(t_Valeur)
            End If
        Else
            t_Valeur = ParseDouble(p_texte)
            t_ValeurFormatee = FormatDouble(t_Valeur)
        End If
        ' Assigning BoxText re-renders the control and writes to the binding, so an unchanged
        ' value is not assigned again.
        If _BoxText = t_ValeurFormatee Then Exit Sub
        BoxText = t_ValeurFormatee
    End Sub
    ''' <summary>Compare la valeur du composant avec la nouvelle valeur et met à jour ce dernier s'il y a un changement.</summary>
    Private Sub g_Verifier_Caractere_Autorise_MinTtimeSpan(ByVal p_texte As String)
        ' The time text is stored as typed. The BoxText setter then rebuilds the displayed form
        ' from it.
        If _BoxText = p_texte Then Exit Sub
        BoxText = p_texte
        LabelTextBox.Text = _labelText
    End Sub

#End Region

#Region "Utilitaires"

    ''' <summary>Retirer les unités d'une chaine.</summary>
    ''' <param name="p_Text">La chaine à formater.</param>
    ''' <returns>La chaine formatée.</returns>
    Private Function g_RetirerCaractereNonNumerique(ByVal p_Text As String) As String
        ' An empty unit is skipped because String.Replace throws on an empty search string. Every
        ' occurrence of the unit is removed, not only the one at either end.
        If LeftUnit.Length > 0 Then
            p_Text = p_Text.Replace(LeftUnit, "")
        End If
        If RightUnit.Length > 0 Then
            p_Text = p_Text.Replace(RightUnit, "")
        End If

        ' Spaces left around the number after the units are removed would otherwise make the
        ' strict parse fail.
        p_Text = p_Text.Trim()
        Return p_Text
    End Function

#End Region

#Region "Algorithmes"

    ''' <summary>Afficher la valeur de façon forcée. C'est à dire quand on passe en Read only.</summary>
    Protected Overridable Sub f_Afficher_Valeur()
        If IsDBNull(_BoxText) Then
            CodeTextBox.Text = String.Empty
            LabelTextBox.Text = String.Empty
            Exit Sub
        End If
        ' Any type other than Integer, Decimal and MinTimeSpan shows the stored text unchanged.
        Select Case _dataType
            Case eTextBoxDataType.Integer : f_Afficher_Valeur_Integer()
            Case eTextBoxDataType.Decimal : f_Afficher_Valeur_Decimal()
            Case eTextBoxDataType.MinTimeSpan : f_Afficher_Valeur_MinTimeSpan()
            Case Else : CodeTextBox.Text = _BoxText
        End Select
        ' The label is refreshed after every display, whatever the type.
        LabelTextBox.Text = _labelText
    End Sub
    ''' <summary>Afficher la valeur de façon forcée pour le type entier.</summary>
    Private Sub f_Afficher_Valeur_Integer()
        If _zeroDisplay = eTextBoxZero.ZeroNoHide Then
            If _BoxText.Length = 0 Then
                CodeTextBox.Text = ""
                Exit Sub
            End If
        End If
        Dim t_Valeur As Long = ParseLong(_BoxText)
        ' ApplyDataType runs before _displayFormat is used, so a change to DecimalDigits or
        ' ThousandsVisible shows up on the next display.
        If Not _formatInitialized Then ApplyDataType()
        ' A zero is hidden only with ZeroYesHide. Other modes format it with _displayFormat like any
        ' other value.
        If (t_Valeur = 0) Then
            If _zeroDisplay = eTextBoxZero.ZeroYesHide Then
                CodeTextBox.Text = ""
                Exit Sub
            End If
        End If

        CodeTextBox.Text = Format(t_Valeur, _displayFormat)
    End Sub
    ''' <summary>Afficher la valeur de façon forcée pour le type décimal.</summary>
    Private Sub f_Afficher_Valeur_Decimal()
        If _zeroDisplay = eTextBoxZero.ZeroNoHide Then
            If _BoxText.Length = 0 Then
                CodeTextBox.Text = ""
                Exit Sub
            End If
        End If
        Dim t_Valeur As Double = ParseDouble(_BoxText)
        ' ApplyDataType runs before _displayFormat is used, so a change to DecimalDigits or
        ' ThousandsVisible shows up on the next display.
        If Not _formatInitialized Then ApplyDataType()
        ' A zero is hidden only with ZeroYesHide. Other modes format it with _displayFormat like any
        ' other value.
        If (t_Valeur = 0) Then
            If _zeroDisplay = eTextBoxZero.ZeroYesHide Then
                CodeTextBox.Text = ""
                Exit Sub
            End If
        End If

        CodeTextBox.Text = Format(t_Valeur, _displayFormat)
    End Sub
    ''' <summary>Afficher la valeur de façon forcée pour le type TimeSpan.</summary>
    Private Sub f_Afficher_Valeur_MinTimeSpan()
        Dim t_Jour As Integer
        Dim t_Heure As Integer
        Dim t_Minute As Integer
        Dim t_TotalMinute As Decimal

        Dim t_Valeur As TimeSpan

        If Not _formatInitialized Then ApplyDataType()

        ' The value is lower-cased and passed through fixed replacements before matching. The
        ' group names read below must exist in _validationRegex.
        Dim t_ValeurNonFormatee As String = _BoxText.ToLower().Replace(StringTable.cmj(36768), StringTable.cmj(36796)).Replace(StringTable.cmj(36794), StringTable.cmj(36790)).Replace(StringTable.cmj(36788), StringTable.cmj(36751)).Replace(StringTable.cmj(36749), "")

        ' If nothing matches, every group value is empty, so the text counts as zero minutes.
        Dim t_ExtractionMatches As System.Text.RegularExpressions.Match = _validationRegex.Match(t_ValeurNonFormatee)
        ' Val returns 0 for an empty string, so a missing part counts as zero.
        t_Jour = CInt(Val(t_ExtractionMatches.Groups(StringTable.cmj(36794)).Value))
        t_Heure = CInt(Val(t_ExtractionMatches.Groups(StringTable.cmj(36747)).Value))
        t_Minute = CInt(Val(t_ExtractionMatches.Groups(StringTable.cmj(36768)).Value))
        ' Days and hours are folded into minutes. For example, 1 day, 2 hours and 5 minutes give
        ' 1440 + 120 + 5 = 1565.
        t_TotalMinute = t_Jour * 1440 + t_Heure * 60 + t_Minute

        ' The zero check comes before the TimeSpan is built, so with ZeroYesHide a zero duration
        ' leaves the box empty.
        If t_TotalMinute = 0 AndAlso _zeroDisplay = eTextBoxZero.ZeroYesHide Then
            CodeTextBox.Text = ""
            Exit Sub
        End If
        t_Valeur = TimeSpan.FromMinutes(CDbl(t_TotalMinute))

        ' Whole days are shown as hours. For example, 1565 minutes give Days 1 and Hours 2, so 26
        ' hours, with the minutes padded to two digits as 05.
        t_Heure = t_Valeur.Days * 24 + t_Valeur.Hours
        If t_Heure > 0 Then
            ' On affiche les heures et les minutes
            CodeTextBox.Text = CStr(t_Heure) & StringTable.cmj(36742) & t_Valeur.Minutes.ToString().PadLeft(2, "0"c) & StringTable.cmj(36738)
        Else
            ' S'il y a moins d'une heure, on affiche juste les minutes
            CodeTextBox.Text = CStr(t_Valeur.Minutes) & StringTable.cmj(36738)
        End If
    End Sub
    ''' <summary>Vérifie la chaine saisie dans le composant.</summary>
    ''' <param name="p_Text">La chaine à vérifier</param>
    ''' <returns>True si la saisie est valide.</returns>
    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        ' Units are removed before every check, so text that is already displayed with LeftUnit or
        ' RightUnit can be checked again.
        Select Case _dataType
            Case eTextBoxDataType.Integer
                Return f_Valider_Saisie_Integer(g_RetirerCaractereNonNumerique(p_Text))
            Case eTextBoxDataType.Decimal
                Return f_Valider_Saisie_Decimal(g_RetirerCaractereNonNumerique(p_Text))
            ' Any type other than Integer and Decimal falls here, and that check always returns
            ' True.
            Case Else
                Return f_Valider_Saisie_MinTimeSpan(g_RetirerCaractereNonNumerique(p_Text))
        End Select
    End Function
    ''' <summary>
    ''' Vérifie que la chaine de caractères ne contient pas autre chose que des chiffres et des caractères spéciaux (point)
    ''' pour les types Autorisés Integer. Ceci permet également la détection en temps réel (lorsque l'on écrit dans le TextBox) et la
    ''' mise en forme du texte.
    ''' </summary>
    ''' <param name="p_Text">La chaine à vérifier</param>
    Private Function f_Valider_Saisie_Integer(ByVal p_Text As String) As Boolean
        Dim t_Valeur As Long
        Dim t_Valide As Boolean

        ' Empty text counts as the value 0 and then follows the zero rule below.
        If p_Text.Length = 0 Then
            t_Valeur = 0
            t_Valide = True
        Else
            Try
                ' No decimal point and no surrounding spaces are allowed, and the thousands
                ' separator follows the current culture. Text that overflows a Long fails here and
                ' is rejected like any other unparsable text.
                t_Valeur = Long.Parse(p_Text, Globalization.NumberStyles.AllowThousands Or Globalization.NumberStyles.AllowLeadingSign)
            Catch ex As Exception
                ' On every rejection the whole text is selected and ShowValidationError(1)
                ' is called, so the next keystroke replaces the entry.
                CodeTextBox.Select(0, CodeTextBox.Text.Length)
                ShowValidationError(1)
                Return False
            End Try
        End If

        ' Non-zero values must lie between _minValue and _maxValue, both ends included.
        ' For example, with 1 and 100 the value 150 is rejected and 100 is accepted.
        If t_Valeur = 0 Then
            ' Comparing an enum with Nothing compares it with the enum value 0. A zero is
            ' therefore accepted in every mode except the one whose value is 0.
            If _zeroDisplay <> Nothing Then
                t_Valide = True
            Else
                CodeTextBox.Select(0, CodeTextBox.Text.Length)
                ShowValidationError(1)
                Return False
            End If
        ElseIf t_Valeur < _minValue Or t_Valeur > _maxValue Then
            ' les nouvelles données présentes dans la zone de texte sont hors limites;
            t_Valide = False
        Else
            t_Valide = True
        End If

        If t_Valide = False Then
            CodeTextBox.Select(0, CodeTextBox.Text.Length)
            ShowValidationError(1)
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Vérifie que la chaine de caractères ne contient pas autre chose que des chiffres et des caractères spéciaux (point)
    ''' pour les types Autorisés Decimal. Ceci permet également la détection en temps réel (lorsque l'on écrit dans le TextBox) et la
    ''' mise en forme du texte.
    ''' </summary>
    ''' <param name="p_Text">La chaine à vérifier</param>
    Private Function f_Valider_Saisie_Decimal(ByVal p_Text As String) As Boolean
        Dim t_Valeur As Double
        Dim t_Valide As Boolean

        ' Empty text counts as the value 0 and then follows the zero rule below.
        If p_Text.Length = 0 Then
            t_Valeur = 0
            t_Valide = True
        Else
            Try
                ' A decimal point is also allowed here, using the current culture's separators.
                ' Surrounding spaces are still refused.
                t_Valeur = Double.Parse(p_Text, Globalization.NumberStyles.AllowThousands Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowLeadingSign)
            Catch ex As Exception
                CodeTextBox.Select(0, CodeTextBox.Text.Length)
                ShowValidationError(1)
                Return False
            End Try
        End If

        ' Non-zero values must lie between _minValue and _maxValue, both ends included.
        ' The zero rule is the same as for integers.
        If t_Valeur = 0 Then
            If _zeroDisplay <> Nothing Then
                t_Valide = True
            Else
                CodeTextBox.Select(0, CodeTextBox.Text.Length)
                ShowValidationError(1)
                Return False
            End If
        ElseIf t_Valeur < _minValue Or t_Valeur > _maxValue Then
            ' les nouvelles données présentes dans la zone de texte sont hors limites;
            t_Valide = False
        Else
            t_Valide = True
        End If

        If t_Valide = False Then
            CodeTextBox.Select(0, CodeTextBox.Text.Length)
            ShowValidationError(1)
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Error message of a refused entry: code 1 for a value out of MinValue..MaxValue or not a
    ''' number of the type. The shared Msg_MinMax and Msg_IncorrectValue texts are shown.
    ''' </summary>
    Private Sub ShowValidationError(ByVal p_Code As Integer)
        Dim message As String = If(p_Code = 1 AndAlso _msgMinMax.Length > 0, _msgMinMax, _msgIncorrectValue)
        If message.Length = 0 Then
            message = _minValue.ToString() & " - " & _maxValue.ToString()
        End If
        MsgBox(message, MsgBoxStyle.Exclamation, LabelText)
    End Sub

    ''' <summary>
    ''' Stores a checked entry as the value, formatted by the data type.
    ''' </summary>
    Private Sub f_ChangeValueAfterValidation(ByVal p_Text As String)
        Select Case _dataType
            Case eTextBoxDataType.Integer : g_Verifier_Caractere_Autorise_Integer(g_RetirerCaractereNonNumerique(p_Text))
            Case eTextBoxDataType.Decimal : g_Verifier_Caractere_Autorise_Decimal(g_RetirerCaractereNonNumerique(p_Text))
            Case eTextBoxDataType.MinTimeSpan : g_Verifier_Caractere_Autorise_MinTtimeSpan(p_Text)
            Case Else
                If _BoxText <> p_Text Then BoxText = p_Text
        End Select
    End Sub

    ''' <summary>
    ''' Text set from code: stored as a checked entry, then its label is looked up.
    ''' </summary>
    Private Sub i_Definir_Texte(ByVal p_Text As String)
        f_ChangeValueAfterValidation(p_Text)
        LookupLabel()
    End Sub

    ''' <summary>
    ''' Vérifie que la chaine de caractère corresponde à un TimeSpan.
    ''' </summary>
    ''' <param name="p_Text">La chaine à vérifier.</param>
    ''' <returns>True si la saisie est valide.</returns>
    Private Function f_Valider_Saisie_MinTimeSpan(ByVal p_Text As String) As Boolean
        Return True
    End Function

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Obtient ou défini le texte affiché par le composant. Si la propriété Multiline est 'True', alors ceci est une chaine de caractère 
    ''' contenant le texte avec les caractère CRLF pour les sauts de ligne.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Text As String
        Get
            Return CodeTextBox.Text
        End Get
        Set(ByVal value As String)
            ' Validation runs first, so its selection and selector update happen before the text
            ' is set. Its result does not stop the assignment.
            f_Valider_Saisie(value)
            i_Definir_Texte(value)
        End Set
    End Property
    ''' <summary>
    ''' Obtient ou définit la valeur encapsulée par le composant (données persistantes)
    ''' </summary>
    <Bindable(True)> _
    <Category("Box")> _
    <DefaultValue("")> _
    <Description("La valeur contenue dans ce controle.")> _
    Public Property BoxText As String
        Get
            Return _BoxText
        End Get
        Set(ByVal value As String)
            ' The order is store, then display, then write, so the binding receives the value the
            ' display was built from. A null binding means the control is unbound.
            _BoxText = value
            f_Afficher_Valeur()
            If _dataBinding IsNot Nothing Then
                _dataBinding.WriteValue()
            End If
        End Set
    End Property

    ''' <summary>Obtient ou définit la position gauche de la partie 'boite' du contrôle.</summary>
    <Category("Box")>
    <DefaultValue(-1)> _
    <Description("Position gauche de la partie 'boite' du controle.")> _
    Public Property BoxLeft() As Integer
        Get
            Return _boxLeft
        End Get
        Set(ByVal value As Integer)
            _boxLeft = value
            Invalidate()
        End Set
    End Property
    ''' <summary>Obtient ou définit la largeur de la partie 'boite' du contrôle.</summary>
    <Category("Box")>
    <DefaultValue(100)> _
    <Description("Largeur de la partie 'boite' du controle.")> _
    Public Property BoxWidth() As Integer
        Get
            Return _boxWidth
        End Get
        Set(ByVal value As Integer)
            _boxWidth = value
            Invalidate()
        End Set
    End Property
    ''' <summary>Obtient ou définit la largeur taille du texte du label.</summary>
    <DefaultValue(150)> _
    Public Property LibelleBoxText_Width() As Integer
        Get
            Return _libelleBoxWidth
        End Get
        Set(ByVal value As Integer)
            _libelleBoxWidth = value
            Invalidate()
        End Set
    End Property
    ''' <summary>Obtient ou définit le fait qu'il y ait mise à l'échelle automatique par rapport aux propriétés d'affichage de l'ordinateur.</summary>
    <Category("Box")>
    <DefaultValue(False)> _
    <Description("Active ou non la mise à l'échelle automatique par rapport aux propriétés d'affichage de l'ordinateur.")> _
    Public Property Autoscaling() As Boolean
        Get
            Return _autoscaling
        End Get
        Set(ByVal value As Boolean)
            _autoscaling = value
            MyBase.Invalidate()
        End Set
    End Property

#Region "Box"

    ''' <summary>Retourne ou définit le style de la bordure du contrôle.</summary>
    <Category("Box")>
    <DefaultValue(GetType(BorderStyle), "FixedSingle")>
    <Description("Style de la bordure du controle.")> _
    Public Overloads Property BorderStyle() As BorderStyle
        Get
            Return CodeTextBox.BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            CodeTextBox.BorderStyle = value
            LabelTextBox.BorderStyle = value
            Invalidate()
        End Set
    End Property

#Region "TextBox"

    ''' <summary>Retourne ou définit la position du curseur dans le controle.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property SelectionStart() As Integer
        Get
            Return CodeTextBox.SelectionStart
        End Get
        Set(ByVal value As Integer)
            CodeTextBox.SelectionStart = value
        End Set
    End Property
    ''' <summary>Retourne ou définit la sélection de texte à partir de la position de sélection.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property SelectionLength() As Integer
        Get
            Return CodeTextBox.SelectionLength
        End Get
        Set(ByVal value As Integer)
            CodeTextBox.SelectionLength = value
        End Set
    End Property
    ''' <summary>Retourne ou définit la chaine sélectionnée.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedText() As String
        Get
            Return CodeTextBox.SelectedText
        End Get
        Set(ByVal value As String)
            CodeTextBox.SelectedText = value
            ' The whole resulting text is validated, not only the inserted fragment.
            f_Valider_Saisie(CodeTextBox.Text)
        End Set
    End Property
    ''' <summary>Retourne ou définit l'alignement horizontal du texte.</summary>
    <Category("Box")>
    <DefaultValue(GetType(HorizontalAlignment), "Left")>
    <Description("Alignement horizontal du texte.")> _
    Public Overloads Property TextAlign() As HorizontalAlignment
        Get
            Return CodeTextBox.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            CodeTextBox.TextAlign = value
            MyBase.Invalidate()
        End Set
    End Property
    ''' <summary>Retourne ou définit le fait d'autoriser la saisie d'un texte sur plusieurs ligne.</summary>
    <Category("Box")>
    <DefaultValue(False)> _
    <Description("Autorise ou non la saisie d'un texte sur plusieurs lignes.")> _
    Public Overloads Property Multiline() As Boolean
        Get
            Return CodeTextBox.Multiline
        End Get
        Set(ByVal value As Boolean)
            CodeTextBox.Multiline = value
            MyBase.Invalidate()
        End Set
    End Property
    ''' <summary>Retourne ou définit les barres de défilement en multiligne.</summary>
    <Category("Box")>
    <DefaultValue(GetType(ScrollBars), "None")>
    <Description("Barres de défilement en multiligne.")> _
    Public Overloads Property Scrollbars() As ScrollBars
        Get
            Return CodeTextBox.ScrollBars
        End Get
        Set(ByVal value As ScrollBars)
            CodeTextBox.ScrollBars = value
        End Set
    End Property
    ''' <summary>Retourne ou définit le caractère à afficher pour la saisie d'un mot de passe.</summary>
    <Category("Box")>
    <DefaultValue(ControlChars.NullChar)>
    <Description("Caractère à afficher pour la saisie d'un mot de passe.")> _
    Public Overloads Property PasswordChar() As Char
        Get
            Return CodeTextBox.PasswordChar
        End Get
        Set(ByVal value As Char)
            CodeTextBox.PasswordChar = value
            Invalidate()
        End Set
    End Property
    ''' <summary>Retourne ou définit si le texte d'un contrôle de zone de texte se modifie automatiquement en majuscules ou en minuscules, ou reste inchangé lorsqu'il est entré par l'utilisateur.</summary>
    <Category("Box")>
    <DefaultValue(GetType(CharacterCasing), "Normal")>
    <Description("Transformation automatique des caractères en majuscules ou en minuscules.")> _
    Public Overloads Property CharacterCasing() As CharacterCasing
        Get
            Return CodeTextBox.CharacterCasing
        End Get
        Set(ByVal value As CharacterCasing)
            CodeTextBox.CharacterCasing = value
        End Set
    End Property
    ''' <summary>Retourne ou définit le nombre maximal de caractères que l'utilisateur peut saisir dans le contrôle de zone de texte.</summary>
    <Category("Box")>
    <DefaultValue(32767)>
    <Description("Longueur maximale du texte saisi (tous types de données).")> _
    Public Overloads Property MaxLength() As Integer
        Get
            Return CodeTextBox.MaxLength
        End Get
        Set(ByVal value As Integer)
            CodeTextBox.MaxLength = value
        End Set
    End Property

#End Region

    ''' <summary>Obtient ou définit le nombre de chiffres après la virgule (Type décimal).</summary>
    <Category("Box")>
    <DefaultValue(2)> _
    <Description("Nombre de chiffres après la virgule (type décimal).")> _
    Public Property DecimalDigits As Integer
        Get
            Return _decimalDigits
        End Get
        Set(ByVal value As Integer)
            ' Only 0 to 10 digits are kept. Any other value, such as 12 or -1, becomes 0.
            If (value >= 0 And value <= 10) Then
                _decimalDigits = value
            Else
                _decimalDigits = 0
            End If
            ' Forces ApplyDataType on the next display so the new digit count takes effect.
            _formatInitialized = False
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le comportement du composant vis à vis de la valeur zéro.
    ''' </summary>
    <Category("Box")> _
    <DefaultValue(GetType(eTextBoxZero), "ZeroYesHide")> _
    <Description("Indique le comportement de la valeur zéro (Type décimal ou entier).")> _
    Public Property ZeroValue() As eTextBoxZero
        Get
            Return _zeroDisplay
        End Get
        Set(ByVal value As eTextBoxZero)
            _zeroDisplay = value
        End Set
    End Property
    ''' <summary>
    ''' Obtient ou définit si oui ou non le séparateur de milliers est affiché sur le composant.
    ''' </summary>
    <Category("Box")>
    <DefaultValue(False)> _
    <Description("Indique s'il faut afficher le caractère de séparation des milliers (Type décimal ou entier).")> _
    Public Property ThousandsVisible() As Boolean
        Get
            Return _thousandsVisible
        End Get
        Set(ByVal value As Boolean)
            _thousandsVisible = value
            ' Forces ApplyDataType on the next display so the separator setting takes effect.
            _formatInitialized = False
        End Set
    End Property

#End Region

#End Region

End Class
