' Defines the design-time and run-time properties of VSTextBox and the methods built on them. Most
' properties either forward to the embedded InnerBox or store a private field and then trigger a
' follow-up step. The formatting settings clear _formatInitialized, and the button settings clear
' _imagesLoaded and call Invalidate. ReadOnly and BoxDataType hand off to ApplyStyle and
' ApplyDataType, and the four box colour setters consult _readOnly to decide whether InnerBox
' changes at once. Value goes through GetTypedValue and SetValue, and BindData binds that property
' with Format and Parse handlers picked from the current data type; the remaining methods wrap
' InnerBox clipboard and selection calls with guards.
Partial Public Class VSTextBox
    Inherits System.Windows.Forms.UserControl

#Region "Private Variables"
    ' couleurs du label et de la box

#End Region

    ''' <summary>Retourne ou modifie le texte sélectionné sur le contrôle</summary>
    ''' <remarks>Aucune</remarks>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedText() As String
        Get
            ' The attributes above keep this property out of the property grid and out of
            ' designer-generated code, since a selection only exists at run time; the getter reads
            ' InnerBox live each time.
            Return InnerBox.SelectedText
        End Get
        Set(ByVal Value As String)
            ' The selection is replaced first, then f_Valider_Saisie receives the full resulting
            ' text, not only the inserted fragment.
            InnerBox.SelectedText = Value
            ' Because the whole text is validated, with "12.5" shown and "2" selected, assigning
            ' "9" makes f_Valider_Saisie receive "19.5".
            f_Valider_Saisie(InnerBox.Text)
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(HorizontalAlignment), "Left"), _
    System.ComponentModel.Description("Alignement horizontal du texte.")> _
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return InnerBox.TextAlign

        End Get
        Set(ByVal Value As HorizontalAlignment)
            InnerBox.TextAlign = Value
            ' Invalidate asks the user control itself to repaint, not only InnerBox; TextAlign,
            ' Multiline and PasswordChar do this, while Scrollbars, CharacterCasing and MaxLength
            ' forward their values without it.
            Me.Invalidate()
        End Set
    End Property

    ' propriétés rajoutées
    ''' <summary>Autorise ou non la saisie d'un texte sur plusieurs lignes</summary>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Autorise ou non la saisie d'un texte sur plusieurs lignes.")> _
    Public Property Multiline() As Boolean
        Get
            Return InnerBox.Multiline


        End Get
        Set(ByVal Value As Boolean)
            InnerBox.Multiline = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Barre de défilement apparaissant uniquement dans le cas d'un textBox multiligne</summary>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(ScrollBars), "None"), _
    System.ComponentModel.Description("Barres de défilement en multiligne.")> _
    Public Property Scrollbars() As System.Windows.Forms.ScrollBars
        Get
            Return InnerBox.ScrollBars
        End Get
        Set(ByVal Value As System.Windows.Forms.ScrollBars)
            InnerBox.ScrollBars = Value
        End Set
    End Property

    ' retourne le caractère (masque) utilisé pour le masquage des saisies dans la 
    ' boite de saisie
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(Char.MinValue), _
    System.ComponentModel.Description("Caractère à afficher pour la saisie d'un mot de passe.")> _
    Public Property PasswordChar() As Char
        Get
            Return InnerBox.PasswordChar
        End Get
        Set(ByVal Value As Char)
            ' Char.MinValue, the declared default, is the TextBox value meaning that no masking
            ' character is shown.
            InnerBox.PasswordChar = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(CharacterCasing), "Normal"), _
    System.ComponentModel.Description("Transformation automatique des caractères en majuscules ou en minuscules.")> _
    Public Property CharacterCasing() As CharacterCasing
        Get
            Return InnerBox.CharacterCasing
        End Get
        Set(ByVal Value As CharacterCasing)
            InnerBox.CharacterCasing = Value
        End Set
    End Property

    ''' <summary>
    ''' The limit is the one InnerBox holds.
    ''' </summary>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(2500), _
    System.ComponentModel.Description("Longueur maximale du texte saisi (tous types de données).")> _
    Public Property MaxLength() As Integer
        Get
            Return InnerBox.MaxLength
        End Get
        Set(ByVal Value As Integer)
            ' A TextBox applies this limit to what the user types or pastes, not to text assigned
            ' in code, so text set through SelectedText or Value is not cut to this length by
            ' InnerBox.
            InnerBox.MaxLength = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(2), _
    System.ComponentModel.Description("Nombre de chiffres après la virgule (type décimal).")> _
    Public Property DecimalDigits() As Integer
        Get
            ' Returns the stored count, which the setter has already kept within 0 to 10.
            Return _decimalPlaces
        End Get
        Set(ByVal Value As Integer)

            ' ajout de la vérification que value soit entre 0 et 10 sinon
            Dim entreZeroEtDix As Boolean = (Value >= 0) And (Value <= 10)

            ' Out-of-range input is not clamped to the nearest bound but replaced by 0: 10 stays
            ' 10, 11 becomes 0 and -3 becomes 0. The bounds are inclusive, so 0 and 10 are both
            ' accepted as given.
            If (entreZeroEtDix) Then
                _decimalPlaces = Value

            Else
                _decimalPlaces = 0

            End If

            ' remet la variable à false afin que la fonction f_Afficher_Valeur
            ' soit effectuée
            _formatInitialized = False

        End Set
    End Property

    ' permet de savoir si la valeur 0
    ' doit être affichée ou non => ne sert que pour les valeurs numériques
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(eTextBoxZero), "ZeroYesHide"), _
    System.ComponentModel.Description("Indique le comportement de la valeur zéro (Type décimal ou entier).")> _
    Public Property ZeroValue() As eTextBoxZero
        Get
            Return _zeroBehavior
        End Get
        Set(ByVal Value As eTextBoxZero)
            ' Unlike DecimalDigits, ThousandsVisible and the unit texts, storing a new zero
            ' behaviour leaves _formatInitialized as it is.
            _zeroBehavior = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique s'il faut afficher le caractère de séparation des milliers (Type décimal ou entier).")> _
    Public Property ThousandsVisible() As Boolean
        Get
            Return _thousandsVisible
        End Get
        Set(ByVal Value As Boolean)
            _thousandsVisible = Value

            ' Same reset as DecimalDigits, so the thousands separator choice goes through
            ' f_Afficher_Valeur again instead of being applied to InnerBox here.
            _formatInitialized = False


        End Set
    End Property

    ' ajout de l'unité de quantité
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Texte de l'unité à ajouter à gauche de la valeur (Type décimal ou entier.")> _
    Public Property LeftUnit() As String
        Get
            Return _leftUnit
        End Get
        Set(ByVal Value As String)
            _leftUnit = Value
            ' The unit text is not written into InnerBox by this setter; clearing
            ' _formatInitialized routes it through the same formatting path as the other numeric
            ' display settings.
            _formatInitialized = False
        End Set


    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Texte de l'unité à ajouter à droite de la valeur (Type décimal ou entier.")> _
    Public Property RightUnit() As String
        Get
            Return _rightUnit
        End Get
        Set(ByVal Value As String)
            _rightUnit = Value
            _formatInitialized = False
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(eTextBoxDataType), "String"), _
    System.ComponentModel.Description("Type de données de la valeur contenue dans ce controle.")> _
    Public Property BoxDataType() As eTextBoxDataType
        Get
            ' Besides this getter, BindData reads _dataType to choose its Format and Parse
            ' handlers.
            Return _dataType


        End Get
        Set(ByVal Value As eTextBoxDataType)
            _dataType = Value

            ' The field is stored before ApplyDataType runs, so that method sees the new type.
            ' BindData reads the same field only once, so the data type should be set before
            ' binding; changing it afterwards does not swap the handlers already attached.
            ApplyDataType()

        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Valeur minimale autorisée en saisie (type décimal ou entier).")> _
    Public Property MinValue() As Integer
        Get
            Return _minValue
        End Get
        Set(ByVal Value As Integer)
            ' Stored exactly as given; this setter does not compare it with MaxValue, and both
            ' limits are Integer even when the data type is decimal.
            _minValue = Value
        End Set

    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(Int32.MaxValue), _
    System.ComponentModel.Description("Valeur maximale autorisée en saisie (type décimal ou entier).")> _
    Public Property MaxValue() As Integer
        Get
            Return _maxValue
        End Get
        Set(ByVal Value As Integer)
            ' The declared default, Int32.MaxValue, is the largest Integer, so an untouched
            ' MaxValue places no upper limit below that.
            _maxValue = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("indique si la valeur est en lecture seule.")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal Value As Boolean)
            _readOnly = Value
            ' _readOnly is the flag the four colour setters below consult; it is updated before
            ' ApplyStyle is called.
            ApplyStyle()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _labelText
        End Get
        Set(ByVal Value As String)

            _labelText = Value

            ' The label text is held only in _labelText, not in InnerBox, so Invalidate is what
            ' requests a repaint of the user control after the change.
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return _labelUnderLine
        End Get
        Set(ByVal Value As Boolean)
            _labelUnderLine = Value
            Me.Invalidate()

        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(GetType(StringAlignment), "Near"), _
    System.ComponentModel.Description("Alignement horizontal du libellé.")> _
    Public Property LabelAlignment() As StringAlignment
        Get
            Return _labelAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            _labelAlignment = Value
            Me.Invalidate()

        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Fonte du libellé.")> _
    Public Property LabelFont() As Font
        Get
            Return _labelFont
        End Get
        Set(ByVal Value As Font)
            _labelFont = Value
            ' The Font reference is stored as is; the previous font is neither copied nor disposed
            ' here.
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Window"), _
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As System.Drawing.Color
        Get
            Return _backgroundColor

        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' _backgroundColor is always stored, but InnerBox only changes now when the control is
            ' editable; while _readOnly is True the box's current colour is left untouched.
            _backgroundColor = Value

            ' si on est pas en lecture seule, afficher la couleur
            If (Not Me._readOnly) Then
                InnerBox.BackColor = Value

            End If
        End Set

    End Property

    <System.ComponentModel.Category("Couleurs"), _
System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie.")> _
    Public Property BoxForeColor() As System.Drawing.Color
        Get
            Return _boxForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)

            ' Same pattern for the text colour: always stored, pushed to InnerBox only while
            ' _readOnly is False.
            _boxForeColor = Value

            ' si on est pas en lecture seule, afficher la couleur
            If (Not Me._readOnly) Then
                InnerBox.ForeColor = Value
            End If


        End Set

    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "LemonChiffon"), _
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoBackColor() As System.Drawing.Color
        Get
            Return _boxRoBackColor

        End Get
        Set(ByVal Value As System.Drawing.Color)

            ' Mirror image of BoxBackColor: this colour reaches InnerBox immediately only while
            ' _readOnly is True. Setting BoxBackColor and BoxRoBackColor one after the other
            ' therefore changes InnerBox.BackColor at most once, through whichever setter matches
            ' the current mode.
            _boxRoBackColor = Value

            ' si on est en lecture seule, afficher la couleur
            If (Me._readOnly) Then

                InnerBox.BackColor = Value

            End If
        End Set

    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Black"), _
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoForeColor() As System.Drawing.Color
        Get
            Return _boxRoForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)

            ' Same rule as BoxRoBackColor, applied to the text colour.
            _boxRoForeColor = Value

            ' si on est en lecture seule, afficher la couleur
            If (Me._readOnly) Then
                InnerBox.ForeColor = Value


            End If

        End Set

    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Window"), _
    System.ComponentModel.Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As System.Drawing.Color
        Get
            ' Unlike the label properties, setting LineColor does not call Invalidate.
            Return _lineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)

            _lineColor = Value

        End Set

    End Property

    ''' <summary>Retourne ou définit l'image du bouton gauche (Barre d'outils)</summary>
    ''' <value>Image</value>
    ''' <returns>Image</returns>
    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), "nothing"), _
    System.ComponentModel.Description("Image du bouton gauche.")> _
    Public Property LbtnImage() As System.Drawing.Image
        Get
            Return _primaryButtonImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            _primaryButtonImage = Value
            ' Clearing _imagesLoaded marks the button images as not loaded, and Invalidate
            ' requests the repaint; every image, visibility, enabled and KeepRbtnSpace setter
            ' below repeats this pair.
            _imagesLoaded = False

            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), "nothing"), _
    System.ComponentModel.Description("Image du bouton droit.")> _
    Public Property RbtnImage() As System.Drawing.Image
        Get
            Return _secondaryButtonImage
        End Get
        Set(ByVal Value As System.Drawing.Image)

            _secondaryButtonImage = Value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), "nothing"), _
    System.ComponentModel.Description("Image du deuxième bouton droit.")> _
    Public Property Rbtn2Image() As System.Drawing.Image
        Get
            Return _tertiaryButtonImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            _tertiaryButtonImage = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si le bouton gauche doit etre visible.")> _
    Public Property LbtnVisible() As Boolean
        Get
            Return Me._hasPrimaryButton
        End Get
        Set(ByVal Value As Boolean)
            ' Changing visibility alone goes through the same _imagesLoaded reset as assigning a
            ' new image.
            Me._hasPrimaryButton = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si le bouton droit doit etre visible.")> _
    Public Property RbtnVisible() As Boolean
        Get
            Return Me._hasSecondaryButton
        End Get
        Set(ByVal Value As Boolean)
            Me._hasSecondaryButton = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set

    End Property

    <System.ComponentModel.Category("Boutons"), _
System.ComponentModel.DefaultValue(False), _
System.ComponentModel.Description("Indique si le deuxième bouton droit doit être visible.")> _
    Public Property Rbtn2Visible() As Boolean
        Get
            Return Me._hasTertiaryButton
        End Get
        Set(ByVal Value As Boolean)
            Me._hasTertiaryButton = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(6), _
    System.ComponentModel.Description("Distance entre les deux boutons droits.")> _
    Public Property SizeBetweenRightButtons() As Integer
        Get
            Return _buttonSpacing
        End Get
        Set(ByVal Value As Integer)

            ' Only a repaint is requested here; unlike the image, visibility and enabled setters,
            ' _imagesLoaded is left as it is.
            _buttonSpacing = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si l'espace du premier bouton droit est conservé.")> _
    Public Property KeepRbtnSpace() As Boolean
        Get
            Return Me._keepSecondaryButtonSpace

        End Get
        Set(ByVal Value As Boolean)

            ' Whether the first right button's space is kept goes through the same reset as
            ' showing or hiding a button.
            Me._keepSecondaryButtonSpace = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set

    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si le bouton gauche doit etre Enabled.")> _
    Public Property LbtnEnabled() As Boolean
        Get
            Return Me._primaryButtonEnabled

        End Get
        Set(ByVal Value As Boolean)
            Me._primaryButtonEnabled = Value
            ' Enabled state takes part in the image reset too, so toggling it alone is handled
            ' like changing the image.
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set

    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si le bouton droit doit etre Enabled.")> _
    Public Property RbtnEnabled() As Boolean
        Get
            Return Me._secondaryButtonEnabled

        End Get
        Set(ByVal Value As Boolean)
            Me._secondaryButtonEnabled = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
system.ComponentModel.DefaultValue(True), _
system.ComponentModel.Description("Indique si le deuxième bouton droit doit être Enabled.")> _
    Public Property Rbtn2Enabled() As Boolean
        Get
            Return Me._tertiaryButtonEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me._tertiaryButtonEnabled = Value
            Me._imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTip() As System.Windows.Forms.ToolTip
        Get
            Return _toolTip
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolTip)
            ' A ToolTip assigned here is the one ToolTipText keeps; ToolTipText creates its own
            ' only while this field is still Nothing.
            _toolTip = Value

        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DataEntryValidated() As Boolean
        Get
            ' Reports _dataEntryValidated. There is no setter, and the field is private, so only code inside
            ' the class changes it.
            Return Me._dataEntryValidated
        End Get
    End Property

    ''' <summary>Message de valeur incorrecte dans un contrôle numérique</summary>
    ''' <value>Texte du message</value>
    ''' <returns>String</returns>
    ''' <remarks>Le texte doit contenir &1 pour afficher le nom du champ et &2 pour la valeur modifiée</remarks>
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_IncorrectValue() As String
        Get
            Return _msgIncorrectValue
        End Get
        Set(ByVal Value As String)
            ' Shared, so a single message serves every VSTextBox; assigning it through one
            ' instance changes it for all of them. Per its remarks, the text should carry &1 and
            ' &2 as placeholders.
            _msgIncorrectValue = Value
        End Set
    End Property

    ''' <summary>Message de valeur min max dans un contrôle numérique</summary>
    ''' <value>Texte du message</value>
    ''' <returns>String</returns>
    ''' <remarks>Le texte doit contenir &1 pour afficher le nom du champ et &2 pour la valeur modifiée</remarks>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_MinMax() As String
        Get
            Return _msgMinMax
        End Get
        Set(ByVal Value As String)
            ' Also Shared, so every instance uses the same min/max message.
            _msgMinMax = Value
        End Set
    End Property

    ''' <summary>Service VSTextBox.Copy</summary>
    ''' <value>Texte du message</value>
    ''' <returns>String</returns>
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Copy() As String
        Get
            Return _contextMenuItemText
        End Get
        Set(ByVal Value As String)
            ' Shared as well, and it reads and writes _contextMenuItemText, so one text is used by
            ' every instance.
            _contextMenuItemText = Value
        End Set
    End Property

    ''' <summary>Selectionne le contenu de la cellule lorque celle-ci possède le focus</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Flag permettant de selectionner la cellule lorsqu'elle possède le focus.")> _
    Public Property SelectOnFocus() As Boolean
        Get
            Return Me._selectOnFocus
        End Get
        Set(ByVal Value As Boolean)

            ' Only the flag is stored; setting it selects nothing by itself.
            Me._selectOnFocus = Value

        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Value() As Object
        Get
            ' Value is the property BindData binds to, so the output of the binding's Format
            ' handler is what SetValue receives, and GetTypedValue supplies what the binding reads
            ' back.
            Return GetTypedValue()

        End Get
        Set(ByVal Value As Object)
            ' The setter's parameter is also named Value; VB names are case-insensitive, so value
            ' here is that parameter, not this property.
            Me.SetValue(value)

        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
       System.ComponentModel.DefaultValue(""), _
       System.ComponentModel.Description("Definit le texte du tooltip associée à la box")> _
    Public Property ToolTipText() As String
        Get
            Return _toolTipText

        End Get
        Set(ByVal Value As String)
            _toolTipText = Value
            ' The Trim check means a text made only of spaces counts as empty and creates no
            ' ToolTip; an existing ToolTip is kept in either case, and the text is only stored
            ' here.
            If (_toolTipText.Trim.Length <> 0) Then
                If (Me._toolTip Is Nothing) Then
                    _toolTip = New System.Windows.Forms.ToolTip

                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' With formattingEnabled True the binding raises Format and Parse, and with
    ''' DataSourceUpdateMode.Never the binding itself never writes edits back to the source; only
    ''' source-to-control updates flow through it.
    ''' </summary>
    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' création de la binding qui permettra de binder le control 
        ' sur la source de donnée

        Me._dataBinding = New System.Windows.Forms.Binding("Value", _
            DataSource, DataMember, True, System.Windows.Forms.DataSourceUpdateMode.Never)

        ' ajout dans la liste des bindings du control
        Me.DataBindings.Add(_dataBinding)

        Dim dataType As eTextBoxDataType

        ' binding specifique en fonction du datatype

        dataType = Me._dataType
        ' Integer and Decimal each get their own Format and Parse pair; every other data type,
        ' String included, falls through to ConvertNullToEmpty and IgnoreConvert.
        Select Case (dataType)
            Case eTextBoxDataType.Integer
                ' ajout d'un format et d'un parse
                ' pour la convertion integer/string
                AddHandler _dataBinding.Format, AddressOf MyIntegerConvert
                ' Format runs when a source value is pushed into Value, and Parse runs when Value
                ' would be pushed back toward the source.
                AddHandler _dataBinding.Parse, AddressOf ParseValue

            Case eTextBoxDataType.Decimal
                AddHandler _dataBinding.Format, AddressOf MyDecimalConvert
                AddHandler _dataBinding.Parse, AddressOf FormatBinding

            Case Else
                AddHandler _dataBinding.Format, AddressOf ConvertNullToEmpty
                AddHandler _dataBinding.Parse, AddressOf IgnoreConvert

        End Select

    End Sub

    ' retourne le point en haut à gauche exact ou doit s'afficher le form automatique 
    ' dans les boutons gauche et droit en fonction du location du parent
    Public Function Get_LeftPopUp_Location(ByVal FormSize As Size) As Point

        ' Both popup methods pass the requested form size and a button rectangle to ClampToScreen;
        ' this one uses _leftButtonBounds.
        Return ClampToScreen(FormSize, Me._leftButtonBounds)

    End Function

    ' retourne le point en haut à gauche exact ou doit s'afficher le form automatique 
    ' dans les boutons gauche et droit en fonction du location du parent
    Public Function Get_RightPopUp_Location(ByVal FormSize As Size) As Point
        ' The right popup is placed against _secondaryButtonBounds, the first right button;
        ' neither popup method uses the bounds of the second right button.
        Return ClampToScreen(FormSize, _secondaryButtonBounds)

    End Function

    Public Sub SelectAll()
        ' uniquement si il y a quelque chose à sélectionner sinon ca
        ' fait planter la textbox
        If (Me.InnerBox.Text.Length > 0) Then
            Me.InnerBox.SelectAll()

        End If

    End Sub

    Public Sub Copy()
        ' uniquement si il y a quelque chose à copier sinon ca
        ' fait planter la textbox
        If (Me.InnerBox.SelectionLength > 0) Then
            Me.InnerBox.Copy()

        End If

    End Sub

    Public Sub Cut()
        ' uniquement si il y a quelque chose à couper sinon ca
        ' fait planter la textbox
        If (Me.InnerBox.SelectionLength > 0) Then
            Me.InnerBox.Cut()

        End If
    End Sub

    Public Sub Paste()

        ' Pasting is skipped while _readOnly is True, and also when the clipboard holds no text,
        ' so pasting an image or a file list does nothing.
        If (Not Me._readOnly) Then
            If (System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(DataFormats.Text)) Then
                Me.InnerBox.Paste()

            End If

        End If

    End Sub

    ''' <summary>
    ''' The (sender, EventArgs) signature fits EventHandler, so this method can be attached to an
    ''' event such as a menu item's Click.
    ''' </summary>
    Private Sub CopyToClipboard(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim LenSelection As Integer
        LenSelection = InnerBox.SelectionLength

        ' With a selection only the selected part is copied; with none the whole text is copied;
        ' with empty text nothing happens. The length checks also keep Clipboard.SetText from
        ' receiving an empty string, which it rejects.
        If (LenSelection > 0) Then
            System.Windows.Forms.Clipboard.SetText(InnerBox.SelectedText)
        ElseIf InnerBox.TextLength > 0 Then
            System.Windows.Forms.Clipboard.SetText(InnerBox.Text)
        End If
    End Sub

    ''' <summary>Annuler la modification en cours</summary>
    ''' <remarks>Aucune</remarks>
    Public Sub Cancel()

        ' Cancel keeps no state of its own; what gets restored on screen depends entirely on
        ' f_Afficher_Valeur.
        f_Afficher_Valeur()

    End Sub

End Class
