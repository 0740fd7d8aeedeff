' Holds the control's designer and runtime settings as properties over fields declared elsewhere
' in the class. Most setters only store a value. Those that affect drawing call Invalidate, and
' those affecting buttons or selectability also clear _imagesLoaded. ReadOnly, the box colour
' setters and LibelleSeul push changes straight onto the CodeTextBox and SelectRadioButton
' children, while BoxDataType, Value and Selectionner hand their work to ApplyDataType,
' GetValue/SetValue and UpdateSelection. The Msg_ properties are Shared, so one assignment reaches
' every instance of the control.
Imports System.ComponentModel
Imports System.Data

Imports System.Windows.Forms
Imports System.Windows.Forms.ControlPaint
Imports System.Drawing

Partial Public Class VsCodeLibellePicker
    Inherits System.Windows.Forms.UserControl

#Region "Private Members"

#End Region

#Region "Public Properties"

    ' Caption of the copy menu of a read-only box, unless Msg_Copy gives one.
    Private Const sCopy As String = "Copier"

    ''' <summary>
    ''' The setter never touches CodeTextBox. It only stores the unit and marks the format as not
    ''' initialized, so the text box is not reformatted at this point.
    ''' </summary>
    <Category("Box")> _
    <Localizable(True)> _
    <DefaultValue("")> _
    <Description("Texte de l'unité à ajouter à gauche de la valeur (Type décimal ou entier.")> _
    Public Property LeftUnit() As String
        Get
            Return _leftUnit
        End Get
        Set(ByVal Value As String)
            ' Setting either unit, even to an empty string, turns _formatInitialized off.
            _leftUnit = Value
            _formatInitialized = False
        End Set
    End Property

    <Category("Box")> _
    <Localizable(True)> _
    <DefaultValue("")> _
    <Description("Texte de l'unité à ajouter à droite de la valeur (Type décimal ou entier.")> _
    Public Property RightUnit() As String
        Get
            Return _rightUnit
        End Get
        Set(ByVal Value As String)
            ' Same rule as LeftUnit: any assignment turns _formatInitialized off.
            _rightUnit = Value
            _formatInitialized = False
        End Set
    End Property

    ''' <summary>
    ''' The type is not validated here. ApplyDataType decides what a given eTextBoxDataType means
    ''' for the box.
    ''' </summary>
    <Category("Box")> _
    <DefaultValue(GetType(eTextBoxDataType), "String")> _
    <Description("Type de données de la valeur contenue dans ce controle.")> _
    Public Property BoxDataType() As eTextBoxDataType
        Get
            Return _dataType
        End Get
        Set(ByVal Value As eTextBoxDataType)
            ' The field is written before ApplyDataType runs, so that method sees the new type in
            ' _dataType.
            _dataType = Value
            ApplyDataType()
        End Set
    End Property

    ''' <summary>
    ''' Only stores the bound. It is not compared with MaxValue, and the current text is not checked
    ''' again when it changes.
    ''' </summary>
    <Category("Box")> _
    <DefaultValue(0)> _
    <Description("Valeur minimale autorisée en saisie (type décimal ou entier).")> _
    Public Property MinValue() As Integer
        Get
            Return _minValue
        End Get
        Set(ByVal Value As Integer)
            _minValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The default of Int32.MaxValue means the upper bound excludes no Integer until it is set.
    ''' </summary>
    <Category("Box")> _
    <DefaultValue(Int32.MaxValue)> _
    <Description("Valeur maximale autorisée en saisie (type décimal ou entier).")> _
    Public Property MaxValue() As Integer
        Get
            Return _maxValue
        End Get
        Set(ByVal Value As Integer)
            _maxValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides any base member of that name, so callers reach this property through a
    ''' VsCodeLibellePicker reference.
    ''' </summary>
    <Category("Box")> _
    <DefaultValue(False)> _
    <Description("indique si la valeur est en lecture seule.")> _
    Public Shadows Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal Value As Boolean)
            Me._readOnly = Value
            ' With Selectable cleared, the UserControl itself cannot take focus while read-only.
            ' Setting False restores it.
            Me.SetStyle(System.Windows.Forms.ControlStyles.Selectable, Not Value)
            If Value Then
                ' Only the read-only colour pair is applied here. The normal pair stays in
                ' _boxBackColor/_boxForeColor, so switching back can restore it.
                CodeTextBox.BackColor = _boxRoBackColor
                CodeTextBox.ForeColor = _boxRoForeColor

                ' A new menu is built on every switch to read-only, replacing and releasing the
                ' one the text box held. Switching back detaches it from the text box.
                If _contextMenu IsNot Nothing Then _contextMenu.Dispose()
                _contextMenu = New ContextMenuStrip
                ' Msg_Copy takes precedence when non-empty. For example, Msg_Copy = "Copy" gives a
                ' menu item "Copy", and an empty Msg_Copy gives sCopy.
                If _copyMessage.Length > 0 Then
                    ' Each menu built here has exactly one item, and its click runs OnCopyClick.
                    _contextMenu.Items.Add(_copyMessage, Nothing, AddressOf OnCopyClick)

                Else
                    _contextMenu.Items.Add(sCopy, Nothing, AddressOf OnCopyClick)
                End If
                CodeTextBox.ContextMenuStrip = _contextMenu
            Else
                ' The colours last set through BoxBackColor/BoxForeColor come back here, including
                ' any set while the control was read-only.
                CodeTextBox.BackColor = _boxBackColor
                CodeTextBox.ForeColor = _boxForeColor
                CodeTextBox.ContextMenuStrip = Nothing
            End If
        End Set
    End Property

#End Region

#Region " Appearance Properties "

    ''' <summary>
    ''' The text lives only in _defaultText, which Label_Texte also reads and writes. Invalidate
    ''' makes the next paint pick it up.
    ''' </summary>
    <Category("Libellé")> _
    <Localizable(True)> _
    <DefaultValue("")> _
    <Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _defaultText
        End Get
        Set(ByVal Value As String)
            _defaultText = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True. Only a repaint follows, so the change shows on the next paint.
    ''' </summary>
    <DefaultValue(True)> _
    <Category("Libellé")> _
    <Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return _labelUnderLine
        End Get
        Set(ByVal Value As Boolean)
            _labelUnderLine = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Accepts the three StringAlignment values: Near, Center and Far. Like the other label
    ''' settings, it only requests a repaint.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.StringAlignment), "Near")> _
     <Category("Libellé")> _
    <Description("Alignement horizontal du libellé.")> _
    Public Property LabelAlignment() As System.Drawing.StringAlignment
        Get
            Return _labelAlign
        End Get
        Set(ByVal Value As System.Drawing.StringAlignment)
            _labelAlign = Value
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Applied to the text box immediately only when the control is not read-only. Otherwise the
    ''' colour is kept and shown once ReadOnly goes back to False.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "Window")> _
    <Category("Couleurs")> _
    <Description("Indique la couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As System.Drawing.Color
        Get
            Return _boxBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _boxBackColor = Value
            If Not Me._readOnly Then
                CodeTextBox.BackColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as BoxBackColor: the text box changes now only outside read-only mode.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    <Category("Couleurs")> _
    <Description("Indique la couleur du texte de la valeur dans la boite de saisie.")> _
    Public Property BoxForeColor() As System.Drawing.Color
        Get
            Return _boxForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _boxForeColor = Value
            If Not Me._readOnly Then
                CodeTextBox.ForeColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirror of BoxBackColor. The colour reaches the text box now only while read-only, and
    ''' otherwise waits for the next switch to read-only.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "LemonChiffon")> _
    <Category("Couleurs")> _
    <Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoBackColor() As System.Drawing.Color
        Get
            Return _boxRoBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _boxRoBackColor = Value
            If Me._readOnly Then
                CodeTextBox.BackColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as BoxRoBackColor, for the text colour.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "Black")> _
    <Category("Couleurs")> _
    <Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoForeColor() As System.Drawing.Color
        Get
            Return _boxRoForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _boxRoForeColor = Value
            If Me._readOnly Then
                CodeTextBox.ForeColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The colour is stored and a repaint is requested. The field is not used anywhere in this
    ''' file.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "Window")> _
    <Category("Couleurs")> _
    <Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As System.Drawing.Color
        Get
            Return _lineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _lineColor = Value
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Holds the left button's image. See the button setters' comment below for how _imagesLoaded
    ''' is handled.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Image), "nothing")> _
    <Category("Boutons")> _
    <Description("Image du bouton gauche.")> _
    Public Property LbtnImage() As System.Drawing.Image
        Get
            Return _leftButtonImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            _leftButtonImage = Value
            ' The setters for button images, button visibility and enabled state,
            ' KeepRbtnSpace and Selectionnable all clear _imagesLoaded before repainting. The label
            ' and colour setters only repaint.
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Read-only here, so the designer cannot assign it; its value comes from _rightButtonImage.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Image), "nothing")> _
    <Category("Boutons")> _
    <Description("Image du bouton droit.")> _
    Public ReadOnly Property RbtnImage() As System.Drawing.Image
        Get
            Return _rightButtonImage
        End Get

    End Property

    ''' <summary>
    ''' Treated like a button setting: clearing _imagesLoaded and repainting lets the button space
    ''' be worked out again.
    ''' </summary>
    <DefaultValue(True)> _
    <Category("Boutons")> _
    <Description("Indique si l'espace du premier bouton droit est conservé.")> _
    Public Property KeepRbtnSpace() As Boolean
        Get
            Return _keepRightButtonSpace
        End Get
        Set(ByVal value As Boolean)
            _keepRightButtonSpace = value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Hidden by default. Setting it clears _imagesLoaded and repaints.
    ''' </summary>
    <DefaultValue(False)> _
    <Category("Boutons")> _
    <Description("Indique si le bouton gauche doit etre visible.")> _
    Public Property LbtnVisible() As Boolean
        Get
            Return _leftButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            _leftButtonVisible = Value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Read-only here; its value comes from _rightButtonVisible.
    ''' </summary>
    <DefaultValue(False)> _
    <Category("Boutons")> _
    <Description("Indique si le bouton droit doit etre visible.")> _
    Public ReadOnly Property RbtnVisible() As Boolean
        Get
            Return _rightButtonVisible
        End Get

    End Property

    ''' <summary>
    ''' Unlike the other button settings, this does not clear _imagesLoaded. It only requests a
    ''' repaint with the new spacing.
    ''' </summary>
    <DefaultValue(6)> _
    <Category("Boutons")> _
    <Description("Distance entre les deux boutons droits.")> _
    Public Property SizeBetweenRightButtons() As Integer
        Get
            Return _buttonSpacing
        End Get
        Set(ByVal value As Integer)
            _buttonSpacing = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(True)> _
    <Category("Boutons")> _
    <Description("Indique si le bouton gauche doit etre Enabled.")> _
    Public Property LbtnEnabled() As Boolean
        Get
            Return _leftButtonEnabled
        End Get
        Set(ByVal Value As Boolean)
            _leftButtonEnabled = Value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Writable, although RbtnImage and RbtnVisible are read-only in this file.
    ''' </summary>
    <DefaultValue(True)> _
    <Category("Boutons")> _
    <Description("Indique si le bouton droit doit etre Enabled.")> _
    Public Property RbtnEnabled() As Boolean
        Get
            Return _rightButtonEnabled
        End Get
        Set(ByVal Value As Boolean)
            _rightButtonEnabled = Value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and not serialized, so it must be assigned in code. The setter
    ''' only keeps the reference.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTip() As System.Windows.Forms.ToolTip
        Get
            Return _toolTip
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolTip)
            _toolTip = Value
        End Set
    End Property

#End Region

#Region "Public Method"

    ''' <summary>
    ''' Read-only view of _entryValidated. Nothing in this file writes that flag.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DataEntryValidated() As Boolean
        Get
            Return _entryValidated
        End Get
    End Property

    ''' <summary>
    ''' Shared and hidden from the designer, so one assignment in code sets the text for every
    ''' instance of the control.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_IncorrectValue() As String
        Get
            Return _msgIncorrectValue
        End Get
        Set(ByVal Value As String)
            _msgIncorrectValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared like Msg_IncorrectValue. The setter only stores the text.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_MinMax() As String
        Get
            Return _msgMinMax
        End Get
        Set(ByVal Value As String)
            _msgMinMax = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only when ReadOnly is set to True. Menus already built keep their old caption until
    ''' ReadOnly is set to True again.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Copy() As String
        Get
            Return _copyMessage
        End Get
        Set(ByVal Value As String)
            _copyMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag. No focus handling is attached to it here.
    ''' </summary>
    <Category("Box")> _
    <DefaultValue(False)> _
    <Description("Flag permettant de selectionner la cellule lorsqu'elle possède le focus.")> _
    Public Property SelectOnFocus() As Boolean
        Get
            Return _selectOnFocus
        End Get
        Set(ByVal Value As Boolean)
            _selectOnFocus = Value
        End Set
    End Property

    ''' <summary>
    ''' Untyped entry point. Both directions pass straight to GetValue and SetValue, which decide
    ''' how the object relates to the current data type.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property Value() As Object
        Get
            Return GetValue()
        End Get
        Set(ByVal Value As Object)
            SetValue(Value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Source, Table, Colonne_Code and Colonne_Libelle only store their values. No lookup or check
    ''' against the DataSet happens when they are set.
    ''' </summary>
    Public Property Source() As DataSet
        Get
            Return _dataSet
        End Get
        Set(ByVal Value As DataSet)
            _dataSet = Value
        End Set
    End Property

    <DefaultValue("")> _
    Public Property Table() As String
        Get
            Return _tableName
        End Get
        Set(ByVal Value As String)
            _tableName = Value
        End Set
    End Property

    <DefaultValue("")> _
    Public Property Colonne_Code() As String
        Get
            Return _codeColumnName
        End Get
        Set(ByVal Value As String)
            _codeColumnName = Value
        End Set
    End Property

    <DefaultValue("")> _
    Public Property Colonne_Libelle() As String
        Get
            Return _labelColumnName
        End Get
        Set(ByVal Value As String)
            _labelColumnName = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. The default string is not interpreted anywhere in this file.
    ''' </summary>
    <DefaultValue("_#0000")> _
    Public Property Code_Localisation() As String
        Get
            Return _codeLocalisation
        End Get
        Set(ByVal Value As String)
            _codeLocalisation = Value
        End Set
    End Property

    ''' <summary>
    ''' In LibelleSeul mode the text goes to SelectRadioButton and _defaultText is left unchanged,
    ''' so the getter still returns the earlier label. In the other mode it behaves like LabelText.
    ''' </summary>
    Public Property Label_Texte() As String
        Get
            Return _defaultText
        End Get
        Set(ByVal Value As String)
            If _libelleSeul Then
                SelectRadioButton.Text = Value
            Else
                _defaultText = Value
            End If
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Holds an IfrmPickerCodeLib reference. Assigning it opens nothing.
    ''' </summary>
    Public Property Picker() As IfrmPickerCodeLib
        Get
            Return _pickerForm
        End Get
        Set(ByVal Value As IfrmPickerCodeLib)
            _pickerForm = Value
        End Set
    End Property

    ''' <summary>
    ''' TitrePicker and Filtre_Permanent are stored as given, with no check on their content.
    ''' </summary>
    Public Property TitrePicker() As String
        Get
            Return _titrePicker
        End Get
        Set(ByVal Value As String)
            _titrePicker = Value
        End Set
    End Property

    Public Property Filtre_Permanent() As String
        Get
            Return _baseFilter
        End Get
        Set(ByVal Value As String)
            _baseFilter = Value
        End Set
    End Property

    ''' <summary>
    ''' Gates Selectionner. Turning it off leaves _isSelected as it is, so a selected control stays
    ''' selected but can no longer be changed through Selectionner.
    ''' </summary>
    Public Property Selectionnable() As Boolean
        Get
            Return _selectionnable
        End Get
        Set(ByVal Value As Boolean)
            _selectionnable = Value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Stored only. It has no effect on the Selectionner setter here.
    ''' </summary>
    Public Property AutoCheck() As Boolean
        Get
            Return _autoCheck
        End Get
        Set(ByVal Value As Boolean)
            _autoCheck = Value
        End Set
    End Property

    Public Property Selectionner() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal Value As Boolean)
            ' Ignored unless Selectionnable is True, and ignored when the value is unchanged.
            ' This setter never writes _isSelected itself; the change is handed to
            ' UpdateSelection.
            If _selectionnable Then
                If _isSelected <> Value Then
                    ' For example, with Selectionnable True and _isSelected False, assigning True
                    ' calls UpdateSelection(True). Assigning False in that state calls nothing.
                    UpdateSelection(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other button setters, this clears _imagesLoaded and repaints.
    ''' </summary>
    <Category("Boutons")> _
    <DefaultValue(GetType(System.Drawing.Image), "nothing")> _
    <Description("Image du deuxième bouton droit.")> _
    Public Property Image_Selection() As System.Drawing.Image
        Get
            Return _rightButton2Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            _rightButton2Image = Value
            _imagesLoaded = False
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The radio button's width is computed once, at the moment this is set, so later resizes of
    ''' the control are not followed here.
    ''' </summary>
    Public Property LibelleSeul() As Boolean
        Get
            Return _libelleSeul
        End Get
        Set(ByVal Value As Boolean)
            _libelleSeul = Value
            If Value Then
                ' Widens the radio button to carry the label itself. For example, a control 200
                ' pixels wide gives a width of 197.
                SelectRadioButton.Width = Me.Width - 3
            Else
                ' Back to a bare 13-pixel radio button at the top, leaving the rest of the width
                ' to the painted label.
                SelectRadioButton.Top = 0
                SelectRadioButton.Width = 13
            End If
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Affiche_Couleur and Couleur only store their value and request a repaint.
    ''' </summary>
    Public Property Affiche_Couleur() As Boolean
        Get
            Return _afficheCouleur
        End Get
        Set(ByVal Value As Boolean)
            _afficheCouleur = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property Couleur() As System.Drawing.Color
        Get
            Return _colorValue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _colorValue = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Stored in _hoverBackColor, and a repaint is requested.
    ''' </summary>
    Public Property Couleur_Selection() As System.Drawing.Color
        Get
            Return _hoverBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _hoverBackColor = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Unlike Couleur_Selection, this does not call Invalidate, so the new colour appears only when
    ''' something else causes a repaint.
    ''' </summary>
    Public Property Couleur_Fond() As System.Drawing.Color
        Get
            Return _activeBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _activeBackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the column name is stored. Nothing in this file reads that column from Source.
    ''' </summary>
    Public Property Nom_Colonne_Couleur() As String
        Get
            Return _colorColumn
        End Get
        Set(ByVal Value As String)
            _colorColumn = Value
        End Set
    End Property

End Class
