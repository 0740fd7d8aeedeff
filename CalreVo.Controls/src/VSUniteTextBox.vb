Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
'''  Ce controle est un controle reprenant dans une seule boite les 2 représentations affichées d'une donnée.
''' </summary>
''' <remarks></remarks>
Partial Public Class VSUniteTextBox
#Region "VARIABLES DE DECLARATIONS DES PROPRIETES DU CONTROLE"
    'Couleurs des controles
    Private ColorMng As VSColorManager
    ''' <summary>
    ''' Supplies the separator and sign characters used by key filtering and by f_ConvertToDouble.
    ''' </summary>
    Private _nfi As System.Globalization.NumberFormatInfo

    'Dimensions du controle
    Private _BoxWidth As Integer = 100                          'Largeur du champ
    Private Init_Size As SizeF                                  'Dimension du controle
    Private _ChkCheckBox As Boolean                             'Affiche ou non la checkbox
    Private _BoxHeight As Integer = 20                          'Hauteur du champ
    Private _BoxLeft As Integer = -1                            'Left du controle
    Private _UnitLabelText As String = StringTable.GetString(35026) 'Texte de l'unité
    Private _BoxValeur As Object                                'Valeur dans la boite

    'Propriétés de la box : controle présent à l'écran
    Private _ChkActif As Boolean                                'Gestion de la saisie suivant la valeur de la checkbox
    Private _wellSubmiting As Boolean
    Private _ChkCheckState As Boolean = False                   'Gestion de la valeur de la checkbox
    Private _ChkReadOnly As Boolean = False
    Private _BoxFormat As String = ""                           'Format d'affichage de la valeur
    ''' <summary>
    ''' Built only for durations, by f_BoxDataType, and tried in index order by
    ''' f_ValueIsCorrectTimeSpan.
    ''' </summary>
    Private _boxValueTypeMatch(3) As Regex                      'Expressions regulieres donnant les elements de la valeur
    Private _DataEntryValidated As Boolean = True               'True si la donnée est validée

    Protected _BoxText As String = ""                           'Texte dans la box

    'Propriétés du libellé
    Private _LabelText As String = ""                           'Texte du label
    Private _LabelAlignement As StringAlignment                 'Alignement horizontal du libelle
    Private _LabelStringFormat As StringFormat                  'Objet de formatage du libellé
    Private _LabelUnderLine As Boolean = True                   'Gestion du soulignement du libellé
    Private _LabelFont As Font                                  'Police utilisée pour le libellé

    'Couleurs utilisées
    Private _BoxBackColor As Color                              'Couleur arrière plan
    Private _BoxForeColor As Color                              'Couleur encre
    Private _BoxReadOnlyBackColor As Color                      'Couleur arrière plan pour lecture seule
    Private _BoxReadOnlyForeColor As Color                      'Couleur encre pour lecture seule
    Private _LineColor As Color                                 'Couleur du trait sous le texte

    Private _BoxSetLayout As Boolean = False

    'Propriétés de la box : gestion de la valeur dans la case
    Private _BoxDataType As eUniteBoxDataType                   'Type de la valeur dans la boite
    Private _BoxDecimalDigits As Integer                        'Nombre de décimales traitées pour l'affichage de la valeur
    ''' <summary>
    ''' False means _BoxFormat must be rebuilt before the next display. DecimalDigits and
    ''' ThousandsVisible clear it.
    ''' </summary>
    Private _BoxDateAvailable As Boolean = False                'Flag indiquant que le format de la valeur est à jour
    ''' <summary>
    ''' Compared with the entered value for numbers and with the total minutes for durations. A zero
    ''' entry is not range-checked.
    ''' </summary>
    Private _BoxMinValue As Integer                             'Valeur minimale contrôlée
    Private _BoxMaxValue As Integer                             'Valeur maximale contrôlée
    Private _ZeroValue As eTextBoxZero                          'Gestion de la valeur zéro
    Private _BoxThousands As Boolean = False                    'Affiche les milliers ou non

    Private _tooltip As System.Windows.Forms.ToolTip            'Controle tooltip gérant l'affichage du tooltip de la boite de saisie
    ''' <summary>
    ''' Set in KeyDown and read in the following KeyPress.
    ''' </summary>
    Private _DecimalKeyDown As Boolean = False                  'True si la touche décimale du pavé numérique vient d'être enfoncée
    ''' <summary>
    ''' False forces both scale ratios to 1.
    ''' </summary>
    Private _Autoscaling As Boolean = True                          'Gestion de la mise à l'échelle automatique
    Private _ReadOnly As Boolean = False                        'Valeur en lecture seule
    ''' <summary>
    ''' Consulted in KeyPress for durations, beyond digits and control keys.
    ''' </summary>
    Private _BoxDataDurationAllowsChars As List(Of Char)        'Caractères autorisés en saisie d'une durée

    'Messages utilisés par les classes comme message par defaut
    Private Shared _Msg_IncorrectValue As String        'Message affiché lorsque la valeur est incorrecte
    ''' <summary>
    ''' Shared by all instances; a non-empty value replaces the built-in text.
    ''' </summary>
    Private Shared _Msg_IncorrectDuree As String        'Message affiché lorsque la durée est incorrecte
    Private Shared _Msg_MinMax As String                'Message affiché lorsque la valeur est en dehors des limites
    Private Shared _Msg_Copy As String                  'Libellé du menu de copie

    'Propriétés databinding
    Private _DataBindings As Binding                            'Objet de gestion du Databinding du controle
    Private _SizeBetweenRightButtons As Integer = 6             'Distance entre les controles
    Private _re_RightBoutonEnable As Boolean = True             'Flag interne permettant d'activer ou desactiver l'utilisation des boutons droite
    Private _SelectOnFocus As Boolean = False                   'Sélectionne la saisie lorsqu'elle récupère le focus

    'Facteurs de mise à l'échelle
    Private _ratioX As Single = 1                               'Facteur de mise à l'échelle horizontale
    Private _ratioY As Single = 1                               'Facteur de mise à l'échelle verticale

    'menu contextuel de la boite de saisie
    Private _boxContextMenu As ContextMenuStrip
#End Region
#Region "EVENEMENTS"
    'Evènements déclarés par l'utilisateur
    Public Event LeftButtonClick As EventHandler                    'Evenement lié au clic sur le bouton de gauche
    Public Event RightButtonClick As EventHandler                   'Evenement lié au clic sur le bouton de droite
    Public Event RightButton2Click()
    ''' <summary>
    ''' Raised from CheckBox1_MouseUp when the state changed. The event args are Nothing for a Space
    ''' toggle.
    ''' </summary>
    Public Event CheckChange(ByRef sender As Object, ByVal e As EventArgs) 'Evenement lié au changement de valeur de la checkbox
    ''' <summary>
    ''' Raised from TextBox1_KeyPress only for characters that pass the data-type filter.
    ''' </summary>
    Public Shadows Event KeyPress As KeyPressEventHandler
    ''' <summary>
    ''' Raised before the control's own handling; Handled there stops it.
    ''' </summary>
    Public Shadows Event KeyDown As KeyEventHandler
    Public Shadows Event KeyUp As KeyEventHandler
    ''' <summary>
    ''' Raised only for valid text on an editable control. The sender is the inner TextBox.
    ''' </summary>
    Public Shadows Event Validating As CancelEventHandler
    ''' <summary>
    ''' Raised after Validating when that did not cancel.
    ''' </summary>
    Public Event ValidatingValue As VSCancelEventHandler
    ''' <summary>
    ''' Raised after the text has been normalized and stored.
    ''' </summary>
    Public Shadows Event Validated As EventHandler
    ''' <summary>
    ''' Relayed from the inner box with this control as sender.
    ''' </summary>
    Public Shadows Event TextChanged As EventHandler
#End Region
#Region "METHODES before control load"
    ''' <summary>
    ''' InitializeComponent must come first because it creates InnerTextBox, which the handler below
    ''' is attached to.
    ''' </summary>
    Public Sub New()
        ' The InitializeComponent() call is required for Windows Forms designer support.
        Me.InitializeComponent()

        Call f_InitData()
        AddHandler InnerTextBox.KeyUp, AddressOf TextBox1_KeyUp
    End Sub

    ''' <summary>
    ''' Default values of the control, as its properties declare them.
    ''' </summary>
    Private Sub f_InitData()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ColorMng = New VSColorManager()
        _nfi = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
        _LabelStringFormat = New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        _LabelAlignement = StringAlignment.Near
        _LabelFont = Me.Font
        _BoxBackColor = SystemColors.Window
        _BoxForeColor = SystemColors.WindowText
        _BoxReadOnlyBackColor = Color.LemonChiffon
        _BoxReadOnlyForeColor = Color.Black
        _LineColor = SystemColors.Window
        _BoxDataType = eUniteBoxDataType.String
        _BoxDecimalDigits = 2
        _BoxMinValue = 0
        _BoxMaxValue = Integer.MaxValue
        _ZeroValue = eTextBoxZero.ZeroYesHide
        ' Digits and control keys pass anyway; these are the separators of a typed duration.
        _BoxDataDurationAllowsChars = New List(Of Char)(New Char() {" "c, ":"c, "j"c, "h"c, "m"c})
        If _Msg_IncorrectValue Is Nothing Then _Msg_IncorrectValue = ""
        If _Msg_IncorrectDuree Is Nothing Then _Msg_IncorrectDuree = ""
        If _Msg_MinMax Is Nothing Then _Msg_MinMax = ""
        If _Msg_Copy Is Nothing Then _Msg_Copy = ""
        InnerTextBox.BackColor = _BoxBackColor
        InnerTextBox.ForeColor = _BoxForeColor
    End Sub

    ''' <summary>
    ''' Moves the focus on to the next control of the form.
    ''' </summary>
    Private Sub f_GoNextControl()
        If Me.ParentForm IsNot Nothing Then
            Me.ParentForm.SelectNextControl(Me, True, True, True, True)
        End If
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        RaiseEvent KeyUp(Me, e)
    End Sub
#End Region
#Region "PROPRIETES SPECIFIQUES DU CONTROLE"
    ''' <summary>
    ''' Setting Text validates first, which may show the message box. Only accepted text is then
    ''' normalized and stored.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Text() As String
        Get
            ' This returns the displayed text, which may differ from BoxText: it may be formatted,
            ' or blank for a hidden zero.
            Return InnerTextBox.Text
        End Get
        Set(ByVal Value As String)
            If f_Valider_Saisie(Value) Then
                f_ValueSetFromBoxtext(Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant la text dans le control
    ''' </summary>
    ''' <value>valeur de type String</value>
    ''' <returns>valeur de type String</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Bindable(True), _
    System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("La valeur contenue dans ce controle.")> _
    Public Property BoxText() As String
        Get
            Return _BoxText
        End Get
        Set(ByVal Value As String)
            ' The raw text is stored, then redisplayed in the box's format. Because the binding
            ' never updates on its own, the value is pushed to the source explicitly.
            _BoxText = Value
            f_Afficher_Valeur()

            ' An unbound control stops here; WriteValue needs a binding.
            If _DataBindings Is Nothing Then Exit Property
            _DataBindings.WriteValue()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant la largeur du controle représentant le champ saisi
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(100), _
    System.ComponentModel.Description("Largeur de la partie 'boite' du controle.")> _
    Public Property BoxWidth() As Integer
        Get
            Return _BoxWidth
        End Get
        Set(ByVal Value As Integer)
            _BoxWidth = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant la hauteur du controle représentant la boite de saisie
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(20), _
    System.ComponentModel.Description("Hauteur de la partie 'boite' du controle.")> _
    Public Property BoxHeight() As Integer
        Get
            Return _BoxHeight
        End Get
        Set(ByVal Value As Integer)
            _BoxHeight = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant l'abscisse du coin gauche de la boite de saisie
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(-1), _
    System.ComponentModel.Description("Position gauche de la partie 'boite' du controle.")> _
    Public Property BoxLeft() As Integer
        Get
            Return _BoxLeft
        End Get
        Set(ByVal Value As Integer)
            _BoxLeft = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant la gestion du facteur multiplicateur dynamique
    ''' </summary>
    ''' <value>valeur de type Boolean</value>
    ''' <returns>valeur de type Boolean</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Active ou non la mise à l'échelle automatique par rapport aux propriétés d'affichage de l'ordinateur.")> _
    Public Property Autoscaling() As Boolean
        Get
            Return _Autoscaling
        End Get
        Set(ByVal Value As Boolean)
            _Autoscaling = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant le style de bordure de la boite de saisie
    ''' </summary>
    ''' <value>valeur de type BorderStyle</value>
    ''' <returns>valeur de type BorderStyle</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.BorderStyle), "FixedSingle"), _
    System.ComponentModel.Description("Style de la bordure du controle.")> _
    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return InnerTextBox.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            InnerTextBox.BorderStyle = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant la position de départ du texte sélectionné dans le controle
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectionStart() As Integer
        Get
            Return InnerTextBox.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            InnerTextBox.SelectionStart = Value
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant le Longueur du texte sélectionné dans le controle
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectionLength() As Integer
        Get
            Return InnerTextBox.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            InnerTextBox.SelectionLength = Value
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant le texte sélectionné dans le controle
    ''' </summary>
    ''' <value>valeur de type String</value>
    ''' <returns>valeur de type String</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedText() As String
        Get
            Return InnerTextBox.SelectedText
        End Get
        Set(ByVal Value As String)
            InnerTextBox.SelectedText = Value
            f_Valider_Saisie(InnerTextBox.Text)
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant l'alignement horizontal de la boite de saisie
    ''' </summary>
    ''' <value>valeur de type HorizontalAlignment</value>
    ''' <returns>valeur de type HorizontalAlignment</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(HorizontalAlignment), "Left"), _
    System.ComponentModel.Description("Alignement horizontal du texte.")> _
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return InnerTextBox.TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            InnerTextBox.TextAlign = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant si des barres de défilement sont affichées dans le cas d'un texte multiligne
    ''' </summary>
    ''' <value>valeur de type ScrollBars</value>
    ''' <returns>valeur de type ScrollBars</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ScrollBars), "None"), _
    System.ComponentModel.Description("Barres de défilement en multiligne.")> _
    Public Property Scrollbars() As System.Windows.Forms.ScrollBars
        Get
            Return InnerTextBox.ScrollBars
        End Get
        Set(ByVal Value As System.Windows.Forms.ScrollBars)
            InnerTextBox.ScrollBars = Value
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant le Caractère affecté à l'affichage du mot de passe
    ''' </summary>
    ''' <value>valeur de type Char</value>
    ''' <returns>valeur de type Char</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(CChar(Nothing)), _
    System.ComponentModel.Description("Caractère à afficher pour la saisie d'un mot de passe.")> _
    Public Property PasswordChar() As Char
        Get
            Return InnerTextBox.PasswordChar
        End Get
        Set(ByVal Value As Char)
            InnerTextBox.PasswordChar = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant la transformation automatique du texte affiché en majuscule ou minuscule
    ''' </summary>
    ''' <value>valeur de type CharacterCasing</value>
    ''' <returns>valeur de type CharacterCasing</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.CharacterCasing), "Normal"), _
    System.ComponentModel.Description("Transformation automatique des caractères en majuscules ou en minuscules.")> _
    Public Property CharacterCasing() As System.Windows.Forms.CharacterCasing
        Get
            Return InnerTextBox.CharacterCasing
        End Get
        Set(ByVal Value As System.Windows.Forms.CharacterCasing)
            InnerTextBox.CharacterCasing = Value
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant la longueur maximale du texte saisi
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(32767), _
    System.ComponentModel.Description("Longueur maximale du texte saisi (tous types de données).")> _
    Public Property MaxLength() As Integer
        Get
            Return InnerTextBox.MaxLength
        End Get
        Set(ByVal Value As Integer)
            InnerTextBox.MaxLength = Value
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant le nombre de chiffres apres la virgule de la valeur en saisie
    ''' Appliqué au type de donnée Décimal
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks>Entre 0 et 10 </remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(2), _
    System.ComponentModel.Description("Nombre de chiffres après la virgule (type décimal).")> _
    Public Property DecimalDigits() As Integer
        Get
            Return _BoxDecimalDigits
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range counts become 0, not the nearest limit: 12 gives 0 decimals.
            If Value >= 0 And Value <= 10 Then
                _BoxDecimalDigits = Value
            Else
                _BoxDecimalDigits = 0
            End If
            ' The display format is rebuilt on the next display or paint.
            _BoxDateAvailable = False
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant le comportement de la valeur zéro 
    ''' Applique au type de donnée Décimal et Entier
    ''' </summary>
    ''' <value>valeur de type Enum</value>
    ''' <returns>valeur de type Enum</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(GetType(eTextBoxZero), "ZeroYesHide"), _
    System.ComponentModel.Description("Indique le comportement de la valeur zéro (Type décimal ou entier).")> _
    Public Property ZeroValue() As eTextBoxZero
        Get
            Return _ZeroValue
        End Get
        Set(ByVal Value As eTextBoxZero)
            _ZeroValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant l'affichage du séparateur des milliers
    ''' Applique au type de donnée Décimal et Entier
    ''' </summary>
    ''' <value>valeur de type Boolean</value>
    ''' <returns>valeur de type Boolean</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique s'il faut afficher le caractère de séparation des milliers (Type décimal ou entier).")> _
    Public Property ThousandsVisible() As Boolean
        Get
            Return _BoxThousands
        End Get
        Set(ByVal Value As Boolean)
            _BoxThousands = Value
            ' The display format is rebuilt on the next display or paint.
            _BoxDateAvailable = False
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant le Format de la valeur contenu dans la boite de saisie 
    ''' </summary>
    ''' <value>valeur de type Enum : String, Integer, Decimal, Duree</value>
    ''' <returns>valeur de type Enum</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(eUniteBoxDataType.String), _
    System.ComponentModel.Description("Type de données de la valeur contenue dans ce controle.")> _
    Public Property BoxDataType() As eUniteBoxDataType
        Get
            Return _BoxDataType
        End Get
        Set(ByVal Value As eUniteBoxDataType)
            ' Set the type before calling BindData. The Format and Parse handlers are chosen from
            ' the type at binding time, and Dispose removes the pair that matches the type current
            ' at disposal.
            _BoxDataType = Value
            'Premier parametrage du format de la valeur
            Call f_BoxDataType()
        End Set
    End Property
    ''' <summary>
    ''' Propriété lisant ou définissant la valeur minimale éditable par la boite de saisie
    ''' </summary>
    ''' <value>Valeur de type Integer</value>
    ''' <returns>Valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Valeur minimale autorisée en saisie (type décimal ou entier).")> _
    Public Property MinValue() As Integer
        Get
            Return _BoxMinValue
        End Get
        Set(ByVal Value As Integer)
            _BoxMinValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant la valeur maximale éditable par la boite de saisie.
    ''' </summary>
    ''' <value>valeur de type Integer</value>
    ''' <returns>valeur de type Integer</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(Integer.MaxValue), _
    System.ComponentModel.Description("Valeur maximale autorisée en saisie (type décimal ou entier).")> _
    Public Property MaxValue() As Integer
        Get
            Return _BoxMaxValue
        End Get
        Set(ByVal Value As Integer)
            _BoxMaxValue = Value
        End Set
    End Property
#End Region
#Region "PROPRIETES DU CONTROLE"
    ''' <summary>
    ''' Propriété lisant ou définissant l'accès à la checkbox de validation de la donnée via le controle.
    ''' </summary>
    ''' <value>valeur de type Boolean</value>
    ''' <returns>valeur de type Boolean</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Controle"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Lit ou définit si le controle gère la checkbox de validation.")> _
    Public Property CheckBoxVisible() As Boolean
        Get
            Return _ChkCheckBox
        End Get
        Set(ByVal Value As Boolean)
            _ChkCheckBox = Value

            If Value = True Then
                ' With the checkbox shown, editing is locked while it is unchecked.
                Me._ChkActif = Not (_ChkCheckState)
            Else
                _ChkActif = False
            End If
            'Maj du controle checkbox
            Call f_CheckBox()
            If CheckBox1 Is Nothing = False Then
                CheckBox1.Enabled = Value
            End If
            ' The box is read-only while either flag is set, and TabStop follows so that tabbing
            ' skips a locked box.
            InnerTextBox.ReadOnly = _ReadOnly Or _ChkActif
            InnerTextBox.TabStop = Not InnerTextBox.ReadOnly

            'Force le redesinage du control
            Invalidate()
            CheckBox1_CheckedChanged(Nothing, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant l'état de la saisie lorsque la checkbox associée est en place
    ''' </summary>
    ''' <value>Valeur de type Boolean</value>
    ''' <returns>Valeur de type Boolean</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Controle"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Lit ou définit si la zone de saisie et active ou non")> _
    Public ReadOnly Property SaisieActive() As Boolean
        Get
            ' This returns _ChkActif, which is True while the unchecked checkbox locks the box.
            ' True here means input is disabled.
            Return _ChkActif
        End Get
    End Property

    ''' <summary>
    ''' Propriété lisant ou définissant l'état de la checkbox de validation
    ''' </summary>
    ''' <value>Valeur de type Boolean</value>
    ''' <returns>Valeur de type Boolean</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Controle"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Lit ou définit l'état du controle checkbox")> _
    Public Property CheckState() As Boolean
        Get
            Return _ChkCheckState
        End Get
        Set(ByVal Value As Boolean)
            _ChkCheckState = Value
            ' Unchecked locks editing and checked unlocks it, mirroring CheckBoxVisible.
            _ChkActif = Not _ChkCheckState
            If _ReadOnly = False Then
                ' The checkbox is only ever enabled here, never disabled.
                If (_ChkCheckState And CheckBox1 Is Nothing = False) Then
                    CheckBox1.Enabled = True
                End If
                Me.ReadOnly = _ReadOnly
            End If
            InnerTextBox.ReadOnly = _ReadOnly Or _ChkActif

            'redraw le control
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Propriété lisant le caractère modifiable de la donnée
    ''' </summary>
    ''' <value>Valeur de type Boolean <c>True</c>si la valeur est en lecture seule</value>
    ''' <returns>Valeur de type Boolean <c>True</c>si la valeur est en lecture seule</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("indique si la valeur est en lecture seule.")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Private Set(ByVal Value As Boolean)
            _ReadOnly = Value
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue("h"), _
    System.ComponentModel.Description("Texte de l'unité aprés la boite de saisie de la valeur.")> _
    Public Property LabelUnite() As String
        Get
            Return _UnitLabelText
        End Get
        Set(ByVal Value As String)
            _UnitLabelText = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Valeur"), _
    System.ComponentModel.Localizable(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Valeur de retour")> _
    Public Property Valeur() As Object
        Get
            Return _BoxValeur
        End Get
        Set(ByVal Value As Object)
            ' Nothing leaves BoxText as it was. Unlike BoxText, this setter does not write to a
            ' bound source.
            _BoxValeur = Value
            If _BoxValeur IsNot Nothing Then
                _BoxText = _BoxValeur.ToString()
            End If
            f_Afficher_Valeur()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _LabelText
        End Get
        Set(ByVal Value As String)
            _LabelText = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return _LabelUnderLine
        End Get
        Set(ByVal Value As Boolean)
            _LabelUnderLine = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(GetType(StringAlignment), "Near"), _
    System.ComponentModel.Description("Alignement horizontal du libellé.")> _
    Public Property LabelAlignment() As StringAlignment
        Get
            Return _LabelAlignement
        End Get
        Set(ByVal Value As StringAlignment)
            _LabelAlignement = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Fonte du libellé.")> _
    Public Property LabelFont() As Font
        Get
            Return _LabelFont
        End Get
        Set(ByVal Value As Font)
            _LabelFont = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Window"), _
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As Color
        Get
            Return _BoxBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxBackColor = Value
            ' While locked, the new colour is only stored and applied when the box becomes
            ' editable again.
            If Not _ReadOnly And Not _ChkActif Then
                InnerTextBox.BackColor = Value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie.")> _
    Public Property BoxForeColor() As Color
        Get
            Return _BoxForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxForeColor = Value
            If Not _ReadOnly And Not _ChkActif Then
                InnerTextBox.ForeColor = Value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "LemonChiffon"), _
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoBackColor() As Color
        Get
            Return _BoxReadOnlyBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxReadOnlyBackColor = Value
            ' The read-only colours take effect at once only when the box is currently locked.
            If _ReadOnly Or _ChkActif Then
                InnerTextBox.BackColor = Value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Black"), _
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoForeColor() As Color
        Get
            Return _BoxReadOnlyForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxReadOnlyForeColor = Value
            If _ReadOnly Or _ChkActif Then
                InnerTextBox.ForeColor = Value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Window"), _
    System.ComponentModel.Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal Value As Color)
            ' There is no Invalidate, so the new colour appears at the next repaint.
            _LineColor = Value
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(6), _
    System.ComponentModel.Description("Distance entre les deux boutons droits.")> _
    Public Property SizeBetweenRightButtons() As Integer
        Get
            Return _SizeBetweenRightButtons
        End Get
        Set(ByVal Value As Integer)
            _SizeBetweenRightButtons = Value
            Invalidate()
        End Set
    End Property
#End Region
#Region "METHODES privees du control"
    ''' <summary>
    ''' Calcule les facteurs de mise à l'échelle à partir de la fenêtre parente
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Init_Ratio()
        ' With Autoscaling off, sizes are used unscaled.
        If _Autoscaling = False Then
            _ratioX = 1
            _ratioY = 1
            Return
        End If

        ' Without a parent form or its scale dimensions there is nothing to scale against.
        If Me.ParentForm Is Nothing OrElse Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
            _ratioX = 1
            _ratioY = 1
            Return
        End If

        If Me.ParentForm.AutoScaleMode = AutoScaleMode.Font Then
            ' Font mode divides by a 6 x 13 base: 7 x 15 gives ratios of about 1.167 and 1.154.
            _ratioX = Me.ParentForm.CurrentAutoScaleDimensions.Width / 6.0F
            _ratioY = Me.ParentForm.CurrentAutoScaleDimensions.Height / 13.0F
            Return
        End If
        If Me.ParentForm.AutoScaleMode = AutoScaleMode.Dpi Then
            ' DPI mode divides by 96: at 120 DPI both ratios are 1.25.
            _ratioX = Me.ParentForm.CurrentAutoScaleDimensions.Width / 96.0F
            _ratioY = Me.ParentForm.CurrentAutoScaleDimensions.Height / 96.0F
            Return
        End If
        _ratioX = 1
        _ratioY = 1
    End Sub

    Private Sub f_SetLayout()
        _BoxSetLayout = True
    End Sub

    ''' <summary>
    ''' Positionne et dimensionne la boite de saisie
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub f_setTextBoxDimensions(ByVal g As Graphics)
        ' A designer BoxLeft and BoxWidth are scaled by the horizontal ratio before use.
        Dim _left As Integer = CInt(_BoxLeft * _ratioX)
        Dim _width As Integer = CInt(_BoxWidth * _ratioX)
        Dim _unitSize As SizeF = g.MeasureString(_UnitLabelText, Me.Font)

        With InnerTextBox
            .Font = Me.Font
            .Top = 0
            ' -1 or less aligns the box to the right, before the unit text. With Width 393,
            ' BoxWidth 100, ratio 1 and a unit 10 wide, Left = 393 - 100 - 10 - 2 = 281.
            If _BoxLeft <= -1 Then
                'Boite alignée à droite devant l'unité
                .Left = CInt(Me.Width - _width - _unitSize.Width - 2.0F)
                .Width = _width
            Else
                .Left = _left
                ' An explicit Left keeps the box from running past the control's right edge.
                .Width = Math.Min(_width, Me.Width - _left)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The checkbox is created on first need and positioned from the inner box, so the box must be
    ''' placed first.
    ''' </summary>
    Private Sub f_CheckBox()
        If _ChkCheckBox = True Then
            If CheckBox1 Is Nothing Then
                CheckBox1 = New System.Windows.Forms.CheckBox
                Me.Controls.Add(CheckBox1)
                ' AutoCheck is off, so clicks do not toggle the box. Toggling goes only through
                ' CheckBox1_MouseUp, reached by mouse or by Space in CheckBox1_KeyDown.
                CheckBox1.AutoCheck = False
                CheckBox1.TabStop = True
                CheckBox1.UseVisualStyleBackColor = True
                CheckBox1.Checked = _ChkCheckState
            Else
                If CheckBox1.Checked <> _ChkCheckState Then
                    CheckBox1.Checked = _ChkCheckState
                End If
            End If

            'reinit du text de la checkbox
            CheckBox1.Text = String.Empty
            CheckBox1.Width = CInt(15 * _ratioX)
            CheckBox1.Top = CInt(InnerTextBox.Top + (InnerTextBox.Height - CheckBox1.Height) / 2)
            CheckBox1.Left = InnerTextBox.Left - 2 - CheckBox1.Width
            CheckBox1.Visible = True
        Else
            'Pas de checkbox pour ce controle
            If CheckBox1 Is Nothing = False Then
                ' Hiding removes the checkbox from Controls, and a later show creates a new one.
                Me.Controls.Remove(CheckBox1)
            End If
            CheckBox1 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Gestion des couleurs et du menu contextuel selon l'état de lecture seule
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_boxcolors()
        ' A locked box cannot be selected and gets a fresh context menu with only a copy entry. An
        ' editable box keeps the inner TextBox's standard behaviour.
        If _ReadOnly OrElse _ChkActif Then
            Me.SetStyle(ControlStyles.Selectable, False)
            InnerTextBox.BackColor = _BoxReadOnlyBackColor
            InnerTextBox.ForeColor = _BoxReadOnlyForeColor
            If _boxContextMenu IsNot Nothing Then _boxContextMenu.Dispose()
            _boxContextMenu = New ContextMenuStrip
            ' A non-empty shared label replaces the built-in copy caption.
            If _Msg_Copy.Length > 0 Then
                _boxContextMenu.Items.Add(_Msg_Copy, Nothing, AddressOf CopyMenu)
            Else
                _boxContextMenu.Items.Add(StringTable.GetString(35154), Nothing, AddressOf CopyMenu)
            End If
            InnerTextBox.ContextMenuStrip = _boxContextMenu
        Else
            Me.SetStyle(ControlStyles.Selectable, True)
            InnerTextBox.BackColor = _BoxBackColor
            InnerTextBox.ForeColor = _BoxForeColor
            InnerTextBox.ContextMenuStrip = Nothing
        End If

        If _ChkCheckBox Then
            If CheckBox1 IsNot Nothing Then
                ' The checkbox stays usable while the box is only locked by it, but not when the
                ' control is read-only.
                CheckBox1.Enabled = Not _ReadOnly
            End If
        End If
    End Sub
    ''' <summary>
    ''' Controle le formatage du libellé associé à la boite de saisie 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_DrawLabel(ByVal g As Graphics)
        ' The label fills the space left of the box. When a checkbox is shown, 20 more pixels are
        ' kept for it.
        Dim _Rect As New Rectangle
        Dim _SolidBrush As SolidBrush           'Object de dessin

        'Gestion de la couleur du texte
        If Me.Enabled Then
            _SolidBrush = New SolidBrush(Me.ForeColor)
        Else
            _SolidBrush = New SolidBrush(SystemColors.GrayText)
        End If

        With _Rect
            .X = 0
            If InnerTextBox.Multiline Then
                .Y = 2
            Else
                .Y = 0
            End If
            If _ChkCheckBox Then
                .Width = InnerTextBox.Left - 2 - 20    'CheckBox visible
            Else
                .Width = InnerTextBox.Left - 4
            End If
            .Height = Me.Height
        End With

        'paramétrage du format avec _LabelAlignement
        With _LabelStringFormat
            Dim _widthTextLabel As SizeF = g.MeasureString(_LabelText, Me.Font)
            .LineAlignment = StringAlignment.Center    'Centre le label
            .Alignment = _LabelAlignement
        End With
        'Dessin du texte 
        g.DrawString(_LabelText, _LabelFont, _SolidBrush, _Rect, _LabelStringFormat)
        'Gestion de la ligne dessous le label
        If _LabelUnderLine = True Then
            ' The underline spans from the left edge to the width of the label area.
            Dim _StartP As New Point(0, Me.Height - 1)
            Dim _endP As New Point(_Rect.Width, Me.Height - 1)
            Dim _Pen As New Pen(_LineColor)
            g.DrawLine(_Pen, _StartP, _endP)
            _Pen.Dispose()
        End If
        _SolidBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Dessine le texte de l'unité après la boite de saisie
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub f_DrawUnitText(ByVal g As Graphics)
        ' The unit text fills the space from 2 pixels after the box to the right edge.
        Dim _Rect As New Rectangle
        Dim _SolidBrush As SolidBrush           'Object de dessin

        'Gestion de la couleur du texte
        If Me.Enabled Then
            _SolidBrush = New SolidBrush(Me.ForeColor)
        Else
            _SolidBrush = New SolidBrush(SystemColors.GrayText)
        End If

        With _Rect
            .X = InnerTextBox.Right + 2
            If InnerTextBox.Multiline Then
                .Y = 2
            Else
                .Y = 0
            End If
            .Width = Me.Width - InnerTextBox.Right - 2
            .Height = Me.Height
        End With

        ' Near must be set explicitly because the shared format still holds the label's alignment.
        With _LabelStringFormat
            .LineAlignment = StringAlignment.Center    'Centre le texte
            .Alignment = StringAlignment.Near          'Reste à gauche
        End With
        'Dessin du texte 
        g.DrawString(_UnitLabelText, Font, _SolidBrush, _Rect, _LabelStringFormat)
        'Gestion de la ligne dessous le texte
        If _LabelUnderLine = True Then
            Dim _StartP As New Point(_Rect.X, Me.Height - 1)
            Dim _endP As New Point(_Rect.Right, Me.Height - 1)
            Dim _Pen As New Pen(_LineColor)
            g.DrawLine(_Pen, _StartP, _endP)
            _Pen.Dispose()
        End If
        _SolidBrush.Dispose()
    End Sub
    ''' <summary>
    '''  Définit le format d'affichage et les expressions de saisie en fonction du type de donnée
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_BoxDataType()
        Select Case _BoxDataType
            Case eUniteBoxDataType.Integer
                ' The integer pattern is chosen by ThousandsVisible; the negative-value section is
                ' appended after the Select.
                If _BoxThousands Then
                    _BoxFormat = New String(CType(StringTable.GetString(34946), Char()))
                Else
                    _BoxFormat = New String(CType(StringTable.GetString(34974), Char()))
                End If
                'Ajoute le format des valeurs négatives
                _BoxFormat &= StringTable.GetString(34972)
            Case eUniteBoxDataType.Decimal
                If _BoxThousands Then
                    ' PadRight pads the whole pattern to DecimalDigits + 4 characters (+2 without
                    ' group separators). Zeros are added only when the base pattern is shorter, so
                    ' any extra positions become decimal places.
                    _BoxFormat = New String(CType(StringTable.GetString(34970), Char())).PadRight(_BoxDecimalDigits + 4, "0"c)
                Else
                    _BoxFormat = New String(CType(StringTable.GetString(34965), Char())).PadRight(_BoxDecimalDigits + 2, "0"c)
                End If
                'Ajoute le format des valeurs négatives
                _BoxFormat &= StringTable.GetString(34972)
            ' Only durations use the regexes, and they are rebuilt on each call. Durations need no
            ' numeric pattern because display goes through TimeSpan.
            Case eUniteBoxDataType.Duree
                'crée les expressions regulieres permettant de déterminer si la valeur entrée est correcte
                _boxValueTypeMatch(0) = New Regex(StringTable.GetString(34962), RegexOptions.IgnoreCase)
                _boxValueTypeMatch(1) = New Regex(StringTable.GetString(34843), RegexOptions.IgnoreCase)
                _boxValueTypeMatch(2) = New Regex(StringTable.GetString(34825), RegexOptions.IgnoreCase)
                _boxValueTypeMatch(3) = New Regex(StringTable.GetString(34911), RegexOptions.IgnoreCase)
                _BoxFormat = ""
            Case Else
                _BoxFormat = ""
        End Select

        ' Marks the pattern as current until DecimalDigits or ThousandsVisible change.
        _BoxDateAvailable = True
    End Sub
    ''' <summary>
    ''' Conversions des valeurs en chaine de caractere formatée
    ''' </summary>
    ''' <param name="value">valeur à convertir</param>
    ''' <returns>chaine de caractere formatée</returns>
    ''' <remarks></remarks>
    Private Function boxFORMAT_LongToString(ByVal value As Long) As String
        Return value.ToString(StringTable.GetString(35303))
    End Function
    Private Function boxFORMAT_DoubleToString(ByVal value As Double) As String
        Return value.ToString(StringTable.GetString(35301)).Replace(StringTable.GetString(35320), StringTable.GetString(35318))
    End Function
    Private Function boxFORMAT_MinutesToString(ByVal value As Integer) As String
        ' 1565 minutes gives the same 26 hours and 5 minutes.
        Return boxFORMAT_TimeSpanToString(TimeSpan.FromMinutes(value))
    End Function
    Private Function boxFORMAT_TimeSpanToString(ByVal value As TimeSpan) As String
        ' Days are folded into hours, so 1 day 2 hours 5 minutes shows as 26 hours and 5 minutes.
        Return String.Format(StringTable.GetString(35316), value.Hours + value.Days * 24, value.Minutes)
    End Function
    ''' <summary>
    ''' The text goes through Double first, so a fraction is rounded by Convert.ToInt64 to the
    ''' nearest even integer: 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private Function f_ConvertToInt64(ByVal value As String) As Int64
        Return Convert.ToInt64(f_ConvertToDouble(value))
    End Function
    ''' <summary>
    ''' Nothing, an empty string and unparsable text all return 0, so callers cannot tell a bad
    ''' entry from a real zero.
    ''' </summary>
    Private Function f_ConvertToDouble(ByVal value As String) As Double
        'Si la valeur de la boite de saisie est à vide on retourne une valeur à 0
        If value Is Nothing Then
            Return 0
        End If
        If (value.Length = 0) Then
            Return 0
        End If
        'on transforme le séparateur saisi en séparateur décimal courant
        value = value.Replace(StringTable.GetString(35273), _nfi.NumberDecimalSeparator)

        ' The configured separator was mapped to the current culture's decimal separator just
        ' above. Only a leading sign, a decimal point and group separators are allowed: no spaces,
        ' exponent or currency symbol.
        Try
            Return Double.Parse(value, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowThousands)
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Cette méthode met à jour la valeur à partir du texte de la boite de saisie
    ''' </summary>
    ''' <param name="p_Text">texte saisi par l'utilisateur</param>
    ''' <remarks></remarks>
    Private Sub f_ValueSetFromBoxtext(ByVal p_Text As String)
        ' Numeric and duration text is trimmed; String text is kept exactly as typed.
        Select Case _BoxDataType
            Case eUniteBoxDataType.Integer
                f_setValue_Integer(p_Text.Trim())
            Case eUniteBoxDataType.Decimal
                f_setValue_Decimal(p_Text.Trim())
            Case eUniteBoxDataType.Duree
                f_setValue_Duree(p_Text.Trim())
            Case Else
                f_setValue_String(p_Text)
        End Select
    End Sub

    Private Sub f_setValue_Integer(ByVal p_Text As String)
        Dim _Entier As Long
        Dim _newText As String

        Select Case _ZeroValue
            Case eTextBoxZero.ZeroEmptyYes
                ' Under ZeroEmptyYes an empty entry stays empty. Every other mode turns it into a
                ' formatted zero.
                If p_Text.Length > 0 Then
                    _Entier = f_ConvertToInt64(p_Text)
                    _newText = boxFORMAT_LongToString(_Entier)
                Else
                    _newText = ""
                End If
            Case Else
                _Entier = f_ConvertToInt64(p_Text)
                _newText = boxFORMAT_LongToString(_Entier)
        End Select

        ' Assigning only on change avoids a redundant redisplay and WriteValue.
        If _BoxText <> _newText Then
            BoxText = _newText
        End If
    End Sub
    ''' <summary>
    ''' Only the emptiness of p_Text matters here; the shown value comes from Valeur in minutes.
    ''' Validation must therefore run first, as the Text setter and the Validating/Validated
    ''' sequence do. BoxText is always assigned, so a bound source is written even when the text is
    ''' unchanged.
    ''' </summary>
    Private Sub f_setValue_Duree(ByVal p_Text As String)
        Dim _timeSpan As TimeSpan

        Select Case _ZeroValue
            Case eTextBoxZero.ZeroEmptyYes
                If p_Text.Length > 0 Then
                    _timeSpan = TimeSpan.FromMinutes(CDbl(_BoxValeur))
                    BoxText = boxFORMAT_TimeSpanToString(_timeSpan)
                Else
                    BoxText = ""
                End If
            Case Else
                If p_Text.Length <> 0 Then
                    _timeSpan = TimeSpan.FromMinutes(CDbl(_BoxValeur))
                Else
                    _timeSpan = TimeSpan.Zero
                End If
                BoxText = boxFORMAT_TimeSpanToString(_timeSpan)
        End Select
    End Sub
    Private Sub f_setValue_Decimal(ByVal p_Text As String)
        Dim _decimal As Double
        Dim _newText As String

        Select Case _ZeroValue
            Case eTextBoxZero.ZeroEmptyYes
                If p_Text.Length > 0 Then
                    _decimal = f_ConvertToDouble(p_Text)
                    _newText = boxFORMAT_DoubleToString(_decimal)
                Else
                    _newText = ""
                End If
            Case Else
                _decimal = f_ConvertToDouble(p_Text)
                _newText = boxFORMAT_DoubleToString(_decimal)
        End Select

        ' Assigning only on change avoids a redundant redisplay and WriteValue.
        If _BoxText <> _newText Then
            BoxText = _newText
        End If
    End Sub
    Private Sub f_setValue_String(ByVal p_Text As String)
        ' An equal text is not reassigned, so the bound source is not rewritten.
        If (_BoxText = p_Text) Then Return
        BoxText = p_Text
    End Sub
    ''' <summary>
    ''' Cette méthode positionne la valeur affichée dans la boite de saisie
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub f_Afficher_Valeur()
        If IsDBNull(_BoxText) Then
            InnerTextBox.Text = ""
            Exit Sub
        End If
        Select Case _BoxDataType
            Case eUniteBoxDataType.Integer
                Me.f_DisplayText_Integer()
            Case eUniteBoxDataType.Decimal
                Me.f_DisplayText_Decimal()
            Case eUniteBoxDataType.Duree
                Me.f_DisplayText_Duree()
            Case Else
                InnerTextBox.Text = _BoxText
        End Select
    End Sub
    ''' <summary>
    ''' Under ZeroEmptyYes an empty text shows blank with Valeur 0. Under ZeroYesHide a zero value
    ''' shows blank. Valeur always gets the parsed Long.
    ''' </summary>
    Private Sub f_DisplayText_Integer()
        Dim _Entier As Long
        Select Case _ZeroValue
            Case eTextBoxZero.ZeroEmptyYes
                If _BoxText.Length = 0 Then
                    InnerTextBox.Text = ""
                    _Entier = 0
                    _BoxValeur = _Entier
                    Exit Sub
                End If
        End Select

        _Entier = f_ConvertToInt64(_BoxText)
        _BoxValeur = _Entier
        ' The pattern is rebuilt lazily when a format setting has changed.
        If _BoxDateAvailable = False Then f_BoxDataType()
        If _Entier = 0 Then
            If _ZeroValue = eTextBoxZero.ZeroYesHide Then
                InnerTextBox.Text = ""
                Exit Sub
            End If
        End If
        InnerTextBox.Text = Format(_Entier, _BoxFormat)
    End Sub
    Private Sub f_DisplayText_Decimal()
        Dim _Decimal As Double

        Select Case _ZeroValue
            Case eTextBoxZero.ZeroEmptyYes
                If _BoxText.Length = 0 Then
                    InnerTextBox.Text = ""
                    Exit Sub
                End If
        End Select

        ' Unlike the integer path, Valeur is not updated here.
        _Decimal = f_ConvertToDouble(_BoxText)
        If _BoxDateAvailable = False Then f_BoxDataType()
        If _Decimal = 0 Then
            If _ZeroValue = eTextBoxZero.ZeroYesHide Then
                InnerTextBox.Text = ""
                Exit Sub
            End If
        End If

        InnerTextBox.Text = Format(_Decimal, _BoxFormat)
    End Sub
    ''' <summary>
    ''' The display is built from Valeur in minutes, not from BoxText, so setting BoxText alone does
    ''' not change what a duration box shows. Days are folded into hours: 1500 minutes gives 1 day 1
    ''' hour 0 minutes and is shown as 25 hours 0 minutes.
    ''' </summary>
    Private Sub f_DisplayText_Duree()
        Dim _timeSpan As TimeSpan

        If _BoxDateAvailable = False Then f_BoxDataType()
        _timeSpan = TimeSpan.FromMinutes(CDbl(_BoxValeur))
        InnerTextBox.Text = String.Format(StringTable.GetString(35271), _timeSpan.Hours + _timeSpan.Days * 24, _timeSpan.Minutes)
        InnerTextBox.Text &= StringTable.GetString(35292)
        _wellSubmiting = False
    End Sub

    ''' <summary>
    ''' Valide le texte saisi selon le type de donnée de la boite
    ''' </summary>
    ''' <param name="p_Text">Texte à valider.</param>
    ''' <remarks></remarks>
    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        ' This overload throws the converted value away; use it when only the accept/refuse result
        ' matters.
        Dim value As Object = Nothing
        Return f_Valider_Saisie(p_Text, value)
    End Function
    ''' <summary>
    ''' Depending on the type defined on box , the way the validation is going to be done is different
    ''' for example the validation process is not the same if the data is an integer or a duration
    ''' </summary>
    ''' <param name="p_Text"></param>
    ''' <param name="p_Value"></param>
    ''' <returns></returns>
    ''' <remarks>override this method to enable a new type and a new way to validate the data</remarks>
    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        ' Overridable entry point. A derived type adding a data type must handle it here and in
        ' f_Afficher_Valeur, because both fall back to the String behaviour for unknown types.
        Dim _retVal As Boolean

        Select Case Me._BoxDataType
            Case eUniteBoxDataType.Integer
                _retVal = f_valueIsCorrectInt(p_Text.Trim(), p_Value)
            Case eUniteBoxDataType.Decimal
                _retVal = f_ValueIsCorrectDouble(p_Text.Trim(), p_Value)
            Case eUniteBoxDataType.Duree
                _retVal = f_ValueIsCorrectTimeSpan(p_Text.Trim(), p_Value)
            Case Else
                _retVal = f_ValueIsCorrectString(p_Text, p_Value)
        End Select

        Return _retVal
    End Function

    ''' <summary>
    ''' Vérifie la valeur en premier paramètre et stocke la valeur convertie dans le deuxieme parametre
    ''' </summary>
    ''' <param name="p_Value"></param>
    ''' <param name="p_Data"></param>
    ''' <remarks></remarks>
    Private Function f_valueIsCorrectInt(ByVal p_Value As String, ByRef p_Data As Object) As Boolean
        Dim _long As Long

        If p_Value.Length = 0 Then
            _long = 0
        Else
            Try
                ' Only a sign and group separators are allowed, so decimals fail here. A value
                ' beyond the Long range also fails and reports the range message (code 1), not a
                ' format message.
                _long = Long.Parse(p_Value, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands)
            Catch
                'réinit du focus dans la box
                InnerTextBox.Select(0, InnerTextBox.Text.Length)
                Call f_InitError(1)
                Return False
            End Try
        End If

        'Vérifie que la valeur soit comprise dans les bornes
        If _long = 0 Then
            'La valeur ZERO peut être refusée
            If _ZeroValue = eTextBoxZero.ZeroNo Then
                ' Zero skips the min/max test below and is refused only under ZeroNo. A box with
                ' MinValue 5 therefore still accepts 0 or an empty entry.
                InnerTextBox.Select(0, InnerTextBox.Text.Length)
                Call f_InitError(1)
                Return False
            End If
        ElseIf (_long < _BoxMinValue Or _long > _BoxMaxValue) Then
            InnerTextBox.Select(0, InnerTextBox.Text.Length)
            Call f_InitError(1)
            Return False
        End If

        p_Data = _long
        Return True
    End Function
    Private Function f_ValueIsCorrectDouble(ByVal p_Value As String, ByRef p_Data As Object) As Boolean
        Dim _double As Double

        If p_Value.Length = 0 Then
            _double = 0
        Else
            Try
                ' This parse uses the default Float and thousands styles of the current culture
                ' and does not apply the separator mapping of f_ConvertToDouble. Text accepted
                ' here can therefore differ from what f_ConvertToDouble converts later. A parse
                ' failure uses error code 0, the incorrect-value message.
                _double = Double.Parse(p_Value)
            Catch ex As Exception
                'réinit du focus dans la box
                InnerTextBox.Select(0, InnerTextBox.Text.Length)
                Call f_InitError(0)
                Return False
            End Try
        End If

        'Vérifie que la valeur soit comprise dans les bornes
        If _double = 0 Then
            'La valeur ZERO peut être refusée
            If _ZeroValue = eTextBoxZero.ZeroNo Then
                InnerTextBox.Select(0, InnerTextBox.Text.Length)
                Call f_InitError(1)
                Return False
            End If
        ElseIf (_double < _BoxMinValue Or _double > _BoxMaxValue) Then
            InnerTextBox.Select(0, InnerTextBox.Text.Length)
            Call f_InitError(1)
            Return False
        End If

        p_Data = _double
        Return True
    End Function
    Private Function f_ValueIsCorrectTimeSpan(ByVal p_Value As String, ByRef p_Data As Object) As Boolean
        Dim _minutes As String
        Dim _match As Match

        'Valeur vide : durée nulle
        If p_Value.Length = 0 Then
            ' An empty entry is converted as all-filler parts, so it goes through the same range
            ' check as typed input.
            Return f_ConvertStringToTimeSpan(StringTable.GetString(35290), StringTable.GetString(35290), StringTable.GetString(35290), p_Data)
        End If

        'Cas général d'une valeur typée durée (heures et minutes)
        _match = _boxValueTypeMatch(0).Match(p_Value)
        ' The patterns are tried in order and the first match wins. Pattern 0 yields hours and
        ' minutes, 1 minutes only, 2 hours only, and 3 days and hours, judging by the groups
        ' passed on. Reordering them changes how ambiguous input is read.
        If _match.Success AndAlso _match.Groups.Count >= 3 Then
            _minutes = _match.Groups(2).ToString()
            ' A one-character minutes group gets the same filler string appended before
            ' conversion.
            If _minutes.Length = 1 Then
                _minutes &= StringTable.GetString(35290)
            End If
            Return f_ConvertStringToTimeSpan(StringTable.GetString(35290), _match.Groups(1).ToString(), _minutes, p_Data)
        End If

        _match = _boxValueTypeMatch(1).Match(p_Value)
        If _match.Success AndAlso _match.Groups.Count >= 2 Then
            Return f_ConvertStringToTimeSpan(StringTable.GetString(35290), StringTable.GetString(35290), _match.Groups(1).ToString(), p_Data)
        End If

        _match = _boxValueTypeMatch(2).Match(p_Value)
        If _match.Success AndAlso _match.Groups.Count >= 2 Then
            Return f_ConvertStringToTimeSpan(StringTable.GetString(35290), _match.Groups(1).ToString(), StringTable.GetString(35290), p_Data)
        End If

        _match = _boxValueTypeMatch(3).Match(p_Value)
        If _match.Success AndAlso _match.Groups.Count >= 3 Then
            Return f_ConvertStringToTimeSpan(_match.Groups(1).ToString(), _match.Groups(2).ToString(), StringTable.GetString(35290), p_Data)
        End If

        'Format de saisie incorrect
        Call f_InitError(2)
        Return False
    End Function
    'Fonction de test de la valeur string 
    Private Function f_ValueIsCorrectString(ByVal p_Value As String, ByRef p_Data As Object) As Boolean
        p_Data = p_Value
        Return True
    End Function

    ''' <summary>
    ''' Cette méthode affiche un message d'erreur lorsque la saisie des données est incorrecte
    ''' </summary>
    ''' <param name="p_codeErreur">Code de l'erreur</param>
    ''' <remarks></remarks>
    Private Sub f_InitError(ByVal p_codeErreur As Integer)
        ' Code 1 covers out-of-range values, refused zeros and unparsable integers. Code 3 is the
        ' duration range, code 2 a bad duration, and any other code the generic incorrect-value
        ' message. The message box is modal and uses LabelText as its title.
        Dim p_Message As String                 'Texte d'erreur
        'Constitue le message
        Select Case p_codeErreur
            Case 1      'Valeur hors limites
                ' A non-empty shared template is used for every instance, with the bounds
                ' substituted and formatted by the current display format.
                If _Msg_MinMax.Length > 0 Then
                    p_Message = _Msg_MinMax.Replace(StringTable.GetString(35286), _BoxMinValue.ToString(_BoxFormat))
                    p_Message = p_Message.Replace(StringTable.GetString(35283), _BoxMaxValue.ToString(_BoxFormat))
                Else
                    p_Message = StringTable.GetString(35280) & _BoxMinValue.ToString(_BoxFormat) & StringTable.GetString(35211) & _BoxMaxValue.ToString(_BoxFormat) & StringTable.GetString(35206)
                End If

            Case 2      'Durée incorrecte
                If _Msg_IncorrectDuree.Length > 0 Then
                    p_Message = _Msg_IncorrectDuree
                Else
                    p_Message = StringTable.GetString(35204)
                End If

            Case 3      'Durée hors limites
                If _Msg_MinMax.Length > 0 Then
                    ' Duration bounds are shown as hours and minutes: bounds of 0 and 1440 read as
                    ' 0 and 24 hours.
                    p_Message = _Msg_MinMax.Replace(StringTable.GetString(35286), boxFORMAT_MinutesToString(_BoxMinValue))
                    p_Message = p_Message.Replace(StringTable.GetString(35283), boxFORMAT_MinutesToString(_BoxMaxValue))
                Else
                    p_Message = StringTable.GetString(35280) & boxFORMAT_MinutesToString(_BoxMinValue) & StringTable.GetString(35211) & boxFORMAT_MinutesToString(_BoxMaxValue) & StringTable.GetString(35206)
                End If

            Case Else
                If _Msg_IncorrectValue.Length > 0 Then
                    p_Message = _Msg_IncorrectValue
                Else
                    p_Message = StringTable.GetString(35141)
                End If
        End Select

        'Affiche le message
        MsgBox(p_Message, MsgBoxStyle.Exclamation, LabelText)
    End Sub
#Region "GESTION DE LA DONNEE SELON LE TYPE DE CONTROLE ASSOCIE A CETTE CONTROLE"
    ''' <summary>
    ''' The parts are combined as days * 1440 + hours * 60 + minutes. For example, 1 day, 2 hours
    ''' and 5 minutes give 1440 + 120 + 5 = 1565 minutes. Any part that does not parse jumps to
    ''' LabelError and shows the bad-duration message.
    ''' </summary>
    Private Function f_ConvertStringToTimeSpan(ByVal days As String, ByVal hours As String, ByVal minutes As String, ByRef refValue As Object) As Boolean
        Dim _days As Integer
        Dim _hours As Integer
        Dim _int32 As Int64
        Dim _value As Integer

        'forcage de la valeur si vide
        If days.Trim().Length = 0 Then
            ' A blank part is replaced so that TryParse sees the same filler for every missing
            ' component.
            days = StringTable.GetString(35288)
        End If

        If hours.Trim().Length = 0 Then
            hours = StringTable.GetString(35288)
        End If

        If minutes.Trim().Length = 0 Then
            minutes = StringTable.GetString(35288)
        End If

        If Int32.TryParse(days, _days) = False Then
            GoTo LabelError
        End If
        If Int32.TryParse(hours, _hours) = False Then
            GoTo LabelError
        End If
        If Int32.TryParse(minutes, _int32) = False Then
            GoTo LabelError
        End If

        'Conversion de la saisie en minutes
        _int32 += (_days * 1440 + _hours * 60)

        'Valeur hors limites
        If _int32 < _BoxMinValue Or _int32 > _BoxMaxValue Then
            ' MinValue and MaxValue are read as minutes for durations: with 0 and 1440, anything
            ' above 24 hours is refused. This check comes before the Integer.MaxValue test.
            f_InitError(3)
            Return False
        End If

        ' This keeps the CInt below from overflowing when the bounds alone would let a larger
        ' total through.
        If _int32 > Integer.MaxValue Then
            f_InitError(3)
            Return False
        End If

        ' From here the total is known to fit in an Integer. On success both Valeur and the
        ' caller's reference get the minutes, so validating a duration already changes Valeur.
        ' f_setValue_Duree and f_DisplayText_Duree read that field rather than the text.
        _value = CInt(_int32)

        'mise à jour de la valeur en nombre de minutes
        _BoxValeur = _value
        refValue = _value
        Return True

LabelError:
        f_InitError(2)
        Return False
    End Function
#End Region
#End Region
#Region "METHODES PUBLIQUES DU CONTROLE"

    ''' <summary>
    ''' Methode permettant d'associer la valeur du controle à une source de données.
    ''' </summary>
    ''' <param name="DataSource"></param>
    ''' <param name="DataMember"></param>
    ''' <remarks></remarks>
    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        ' Update mode Never means the source is written only by the WriteValue call in the BoxText
        ' setter. Formatting is enabled so the Format and Parse handlers below take part in the
        ' conversion.
        _DataBindings = New Binding(StringTable.GetString(35115), DataSource, DataMember, True, Windows.Forms.DataSourceUpdateMode.Never)
        Me.DataBindings.Add(_DataBindings)

        'Choisit la conversion selon le type de donnée du controle
        Select Case _BoxDataType
            ' Each type gets its own Format handler. Duree reuses the decimal parse, and Dispose
            ' removes exactly these pairs.
            Case eUniteBoxDataType.Integer
                AddHandler _DataBindings.Format, AddressOf f_BindingFormat_Integer
                AddHandler _DataBindings.Parse, AddressOf f_BindingParse_Integer
            Case eUniteBoxDataType.Decimal
                AddHandler _DataBindings.Format, AddressOf f_BindingFormat_Decimal
                AddHandler _DataBindings.Parse, AddressOf f_BindingParse_Decimal
            Case eUniteBoxDataType.Duree
                AddHandler _DataBindings.Format, AddressOf f_BindingFormat_Duree
                AddHandler _DataBindings.Parse, AddressOf f_BindingParse_Decimal
            Case Else
                AddHandler _DataBindings.Format, AddressOf f_BindingFormat_String
                AddHandler _DataBindings.Parse, AddressOf f_BindingParse_String
        End Select
    End Sub
    Public Function Get_LeftPopUp_Location(ByVal FormSize As System.Drawing.Size) As Point

    End Function
    Public Function Get_RightPopUp_Location(ByVal FormSize As System.Drawing.Size) As Point

    End Function

    ''' <summary>
    ''' SelectAll is guarded so an empty box leaves the caret alone.
    ''' </summary>
    Public Sub SelectAll()
        If InnerTextBox.Text.Length > 0 Then
            InnerTextBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Copie le texte selectionné dans la clipboard
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Copy()
        If InnerTextBox.SelectionLength > 0 Then
            InnerTextBox.Copy()
        End If
    End Sub

    ''' <summary>
    ''' Copie le texte selectionné dans la clipboard et efface le texte dans la selection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Cut()
        If InnerTextBox.SelectionLength > 0 Then
            InnerTextBox.Cut()
        End If
    End Sub

    ''' <summary>
    ''' Colle à l'emplacement du caractère courant, le contenu de la clipboard dans la boite d'édition.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Paste()
        ' Pasting is refused while locked and only accepts text. Pasted text skips the KeyPress
        ' character filter and is checked only when validated.
        If _ReadOnly = False AndAlso _ChkActif = False Then
            'Verifier si la clipboard contient du texte
            If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                InnerTextBox.Paste()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the selection, or the whole text when nothing is selected. Clipboard.SetText rejects
    ''' an empty string, so an empty box copies nothing.
    ''' </summary>
    Private Sub CopyMenu(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _selectionLength As Integer = InnerTextBox.SelectionLength
        If _selectionLength > 0 Then
            Clipboard.SetText(InnerTextBox.SelectedText)
        ElseIf InnerTextBox.TextLength > 0 Then
            Clipboard.SetText(InnerTextBox.Text)
        End If

    End Sub

    ''' <summary>
    ''' Annule la modification de la boite de saisie
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Cancel()
        'Reaffiche la valeur contenue dans la propriété Valeur
        Call f_Afficher_Valeur()
    End Sub

    Public Sub SetNewWidth(ByVal p_Width As Integer)
        ' The ratio is recomputed so the width follows the parent form: 200 at 120 DPI gives 250.
        f_Init_Ratio()
        Me.Width = CInt(p_Width * _ratioX)
    End Sub

    Public Sub SetValue(ByVal Value As Integer)
        Dim _newText As String

        ' Zero bypasses the clamp. Under ZeroEmptyYes it becomes empty text, otherwise a formatted
        ' zero.
        If Value = 0 Then
            If Me._ZeroValue = eTextBoxZero.ZeroEmptyYes Then
                _newText = ""
            Else
                _newText = boxFORMAT_LongToString(0L)
            End If
        Else
            ' Non-zero values are clamped silently, with no message: with MinValue 5, SetValue(2)
            ' stores 5.
            If Value < _BoxMinValue Then
                Value = _BoxMinValue
            ElseIf Value > _BoxMaxValue Then
                Value = _BoxMaxValue
            End If
            _newText = boxFORMAT_LongToString(Value)
        End If

        ' Assigning only on change avoids a redisplay and a WriteValue to the source.
        If (_BoxText = _newText) Then Return
        Me.BoxText = _newText
    End Sub

    Public Sub SetValue(ByVal Value As Decimal)
        SetValue(CDbl(Value))
    End Sub

    Public Sub SetValue(ByVal Value As Double)
        Dim _newText As String

        If Value = 0 Then
            If Me._ZeroValue = eTextBoxZero.ZeroEmptyYes Then
                _newText = ""
            Else
                _newText = boxFORMAT_DoubleToString(0)
            End If
        Else
            ' Double values are clamped to the Integer bounds: with MaxValue 10, 12.75 becomes 10.
            If Value < _BoxMinValue Then
                Value = _BoxMinValue
            ElseIf Value > _BoxMaxValue Then
                Value = _BoxMaxValue
            End If
            _newText = boxFORMAT_DoubleToString(Value)
        End If

        If (_BoxText = _newText) Then Return
        Me.BoxText = _newText
    End Sub
    ''' <summary>
    ''' This parses BoxText rather than the display. Text with a decimal part, or beyond the Integer
    ''' range, returns 0.
    ''' </summary>
    Public Function GetIntegerValue() As Integer
        Dim _integer As Integer

        If _BoxText Is Nothing Then
            Return 0
        End If
        If _BoxText.Length = 0 Then
            Return 0
        End If

        Try
            _integer = Integer.Parse(_BoxText, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands)
        Catch ex As Exception
            _integer = 0
        End Try

        Return _integer
    End Function

    ''' <summary>
    ''' Returns 0 for empty or unparsable text.
    ''' </summary>
    Public Function GetDoubleValue() As Double
        Return f_ConvertToDouble(_BoxText)
    End Function

#End Region
#Region "METHODES DU CONTROLE"
    ''' <summary>
    ''' Message affiché par défaut lorsque la valeur est incorrecte.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_IncorrectValue() As String
        Get
            Return _Msg_IncorrectValue
        End Get
        Set(ByVal Value As String)
            _Msg_IncorrectValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Message affiché par défaut lorsque la durée est incorrecte.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_IncorrectDuree() As String
        Get
            Return _Msg_IncorrectDuree
        End Get
        Set(ByVal Value As String)
            _Msg_IncorrectDuree = Value
        End Set
    End Property

    ''' <summary>
    ''' Message affiché par défaut lorsque la valeur est hors limites.
    ''' On peut utiliser le template {Min} pour la plus petite valeur autorisée, 
    ''' et {Max} pour la valeur maximale possible.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_MinMax() As String
        Get
            Return _Msg_MinMax
        End Get
        Set(ByVal Value As String)
            _Msg_MinMax = Value
        End Set
    End Property

    ''' <summary>
    ''' Libellé du menu contextuel de copie.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shared Property Msg_Copy() As String
        Get
            Return _Msg_Copy
        End Get
        Set(ByVal Value As String)
            _Msg_Copy = Value
        End Set
    End Property

    ''' <summary>
    ''' Tooltip utilisé pour afficher le contenu de la boite de saisie.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTip() As System.Windows.Forms.ToolTip
        Get
            Return _tooltip
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolTip)
            _tooltip = Value
        End Set
    End Property

    ''' <summary>
    ''' Cette propriété est True si la valeur saisie est validée
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DataEntryValidated() As Boolean
        Get
            Return _DataEntryValidated
        End Get
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Flag permettant de selectionner la cellule lorsqu'elle possède le focus.")> _
    Public Property SelectOnFocus() As Boolean
        Get
            Return _SelectOnFocus
        End Get
        Set(ByVal Value As Boolean)
            _SelectOnFocus = Value
        End Set
    End Property
#End Region
#Region "EVENEMENTS DU CONTROLE"

    Private Sub f_ResetLayout(ByVal sender As Object, ByVal e As System.EventArgs)
        _BoxSetLayout = False
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Dessine le controle suivant les propriétés
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        ' The ratios are recomputed on every paint, so a change in the parent form's scaling is
        ' picked up.
        Call f_Init_Ratio()
        If _BoxSetLayout = False Then f_SetLayout()
        If _BoxDateAvailable = False Then f_BoxDataType()

        'Redimensionne le controle à la hauteur de la boite de saisie
        Me.Height = Me.InnerTextBox.Height
        ' The control height is forced to the inner box height first. The box is then placed
        ' before the checkbox and the label, which are positioned from its Left and Top.
        Call f_setTextBoxDimensions(pe.Graphics)
        'Gestion des controles rattaches par checkbox
        Call f_CheckBox()
        Call f_DrawLabel(pe.Graphics)
        Call f_DrawUnitText(pe.Graphics)
        MyBase.OnPaint(pe)
    End Sub
    ''' <summary>
    ''' Gere la notification de tous les controles pour lesquels un redimensionnement doit être effectué
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Layout is worked out in OnPaint, so a resize only needs a repaint.
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Me.DesignMode Then Exit Sub
    End Sub

#Region "LA VALEUR A TOUT MOMENT PEUT ETRE DIFFERENTE DU TEXTE DANS LA BOITE DE SAISIE"
    ''' <summary>
    ''' Gestion des touches dans la boite de saisie
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerTextBox.KeyDown
        ' External KeyDown handlers run first; setting Handled skips all of the control's own key
        ' handling.
        RaiseEvent KeyDown(Me, e)
        If e.Handled Then Exit Sub

        ' The flag is reset on every key so that it only covers the current keystroke.
        _DecimalKeyDown = False
        _wellSubmiting = False
        ' While locked, only Enter (move on), Ctrl+A and Ctrl+C act. Every other key is swallowed.
        If (_ReadOnly Or _ChkActif) Then
            Select Case e.KeyValue
                Case Keys.Control
                    Exit Sub
                Case Keys.Enter
                    f_GoNextControl()
                    e.Handled = True
                    Exit Sub
                Case Keys.A
                    'Selection de la totalité du texte
                    If e.Control Then InnerTextBox.SelectAll()
                    e.Handled = True
                    Exit Sub
                Case Keys.C
                    If e.Control Then InnerTextBox.Copy()
                    e.Handled = True
                    Exit Sub
                Case Else
                    e.Handled = True
                    Exit Sub
            End Select
        End If

        Select Case e.KeyValue

            ' Escape redisplays the stored value, discarding the typed text.
            Case Keys.Escape
                'Annule la modification
                f_Afficher_Valeur()
                InnerTextBox.SelectionLength = 0
                e.Handled = True

            Case Keys.Enter
                ' A multiline box keeps Enter for new lines.
                If InnerTextBox.Multiline Then Exit Sub
                ' Invalid input keeps focus after the message; valid input moves to the next
                ' control.
                If f_Valider_Saisie(InnerTextBox.Text) Then f_GoNextControl() Else InnerTextBox.Focus()
                e.Handled = True

            ' KeyDown comes before KeyPress for each keystroke, so the flag tells KeyPress that
            ' this character came from the numeric pad.
            Case Keys.Decimal
                'Touche décimale du pavé numérique
                _DecimalKeyDown = True

            Case Keys.A
                If e.Control Then
                    InnerTextBox.SelectAll()
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Filters characters by data type. The external KeyPress is raised only for accepted
    ''' characters, with any remapped KeyChar.
    ''' </summary>
    Protected Overridable Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles InnerTextBox.KeyPress
        If _ReadOnly Or _ChkActif Then
            e.Handled = True
            Exit Sub
        End If

        Select Case Me._BoxDataType
            Case eUniteBoxDataType.Integer
                'chiffres, signe négatif, séparateur des milliers et touches de controle
                If Char.IsDigit(e.KeyChar) = False Then
                    ' Integers accept digits, the culture's negative sign and group separator, and
                    ' control keys such as Backspace.
                    If CStr(e.KeyChar) <> _nfi.NegativeSign AndAlso CStr(e.KeyChar) <> _nfi.NumberGroupSeparator AndAlso Char.IsControl(e.KeyChar) = False Then
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            Case eUniteBoxDataType.Decimal
                ' Allow digits, sign, separators and control characters.
                If Char.IsDigit(e.KeyChar) = False Then
                    ' Whatever character the numeric-pad decimal key sends is replaced by the
                    ' first character of the culture's decimal separator. Other stray characters
                    ' are dropped.
                    If CStr(e.KeyChar) <> _nfi.NegativeSign AndAlso CStr(e.KeyChar) <> _nfi.NumberDecimalSeparator AndAlso CStr(e.KeyChar) <> _nfi.NumberGroupSeparator AndAlso Char.IsControl(e.KeyChar) = False Then
                        If _DecimalKeyDown Then
                            'La touche décimale du pavé numérique donne le séparateur courant
                            e.KeyChar = CChar(_nfi.NumberDecimalSeparator)
                        Else
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                End If
            Case eUniteBoxDataType.Duree
                If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False Then
                    ' Durations accept digits, control keys and the configured extra characters
                    ' only.
                    If _BoxDataDurationAllowsChars.Contains(e.KeyChar) = False Then
                        e.Handled = True
                        Exit Sub
                    End If
                End If
        End Select

        RaiseEvent KeyPress(Me, e)
    End Sub

    ''' <summary>
    ''' Valide la valeur contenue dans la boite de saisie à la sortie de la zone de texte.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles InnerTextBox.Validating
        ' DataEntryValidated stays False until Validated runs.
        Dim _BoxContenuValeurControl As Object = Nothing
        _DataEntryValidated = False

        ' A read-only control is never validated and never blocks focus from leaving.
        If _ReadOnly = False Then
            If f_Valider_Saisie(InnerTextBox.Text, _BoxContenuValeurControl) Then
                ' External Validating runs only for text that passed the built-in check.
                ' Cancelling there skips ValidatingValue.
                RaiseEvent Validating(Me, e)
                If e.Cancel Then
                    Exit Sub
                End If

                ' ValidatingValue receives the converted value: a Long, a Double, Integer minutes
                ' or a String depending on BoxDataType.
                Dim _ev As New VSCancelEventArgs(e.Cancel, _BoxContenuValeurControl)
                RaiseEvent ValidatingValue(Me, _ev)
                e.Cancel = _ev.Cancel
            Else
                ' Invalid text cancels, keeping focus in the box after the message has been shown.
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' La valeur saisie est acceptée : elle est affectée au controle
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles InnerTextBox.Validated
        ' Validated normalizes the text and writes it through BoxText, which also pushes it to a
        ' bound source.
        If _ReadOnly = False Then
            _DataEntryValidated = True
            f_ValueSetFromBoxtext(InnerTextBox.Text)
            RaiseEvent Validated(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Affiche le contenu de la boite de saisie dans le tooltip
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerTextBox.MouseHover
        ' The tooltip shows the full text, which helps when the box is too narrow.
        If _tooltip IsNot Nothing Then
            _tooltip.SetToolTip(InnerTextBox, InnerTextBox.Text)
        End If
    End Sub

    ''' <summary>
    ''' Clicking a read-only control passes focus on.
    ''' </summary>
    Private Sub VSUniteTextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        If _ReadOnly Then
            f_GoNextControl()
        End If
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerTextBox.GotFocus
        ' A locked box never keeps focus; it hands it to the next control.
        If _ReadOnly OrElse _ChkActif Then
            f_GoNextControl()
            Exit Sub
        End If

        ' GotFocus follows Enter, so for Integer boxes this clears a selection made by
        ' SelectOnFocus in TextBox1_Enter. The caret is left at the end of the text.
        If _BoxDataType = eUniteBoxDataType.Integer Then
            InnerTextBox.SelectionStart = InnerTextBox.Text.Length
            InnerTextBox.SelectionLength = 0
        End If
    End Sub

    Protected Overridable Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerTextBox.Enter
        If _SelectOnFocus Then
            Call SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Selectionne toute la chaine en cours
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerTextBox.Click
        ' With SelectOnFocus, a click selects everything and is not forwarded. Otherwise it is
        ' raised as this control's Click, which for a read-only control moves focus on.
        If _SelectOnFocus Then
            Call SelectAll()
            Exit Sub
        End If
        Me.OnClick(e)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerTextBox.TextChanged
        _wellSubmiting = False
        RaiseEvent TextChanged(Me, e)
    End Sub

#End Region
#Region "CONVERSIONS DU DATABINDING"
    ''' <summary>
    ''' A database null is shown as empty text.
    ''' </summary>
    Private Sub f_BindingFormat_String(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If IsDBNull(e.Value) Then
            e.Value = ""
        End If
    End Sub

    ''' <summary>
    ''' A database null is shown as a zero, which then follows the zero display rule.
    ''' </summary>
    Private Sub f_BindingFormat_Integer(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If IsDBNull(e.Value) Then e.Value = 0
    End Sub

    Private Sub f_BindingFormat_Decimal(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If IsDBNull(e.Value) Then e.Value = 0D
    End Sub

    Private Sub f_BindingFormat_Duree(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If IsDBNull(e.Value) Then e.Value = 0
    End Sub

    Private Sub f_BindingParse_String(ByVal sender As Object, ByVal e As ConvertEventArgs)
    End Sub

    ''' <summary>
    ''' Empty text becomes 0. Val reads digits up to the first character it cannot use, skips spaces
    ''' and only takes a point as decimal separator: "12.5" gives 12.5, "1 234" gives 1234 and "1,5"
    ''' gives 1.
    ''' </summary>
    Private Sub f_BindingParse_Integer(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.Value = "" Then
            e.Value = 0
            Exit Sub
        End If
        If e.DesiredType IsNot GetType(String) Then
            e.Value = Val(e.Value)
        End If
    End Sub

    Private Sub f_BindingParse_Duree(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.Value = "" Then
            e.Value = 0
            Exit Sub
        End If
        If e.DesiredType IsNot GetType(String) Then
            e.Value = Val(e.Value)
        End If
    End Sub

    ''' <summary>
    ''' Empty text becomes 0. Val reads digits up to the first character it cannot use, skips spaces
    ''' and only takes a point as decimal separator: "12.5" gives 12.5, "1 234" gives 1234 and "1,5"
    ''' gives 1.
    ''' </summary>
    Private Sub f_BindingParse_Decimal(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.Value = "" Then
            e.Value = 0
            Exit Sub
        End If
        If e.DesiredType IsNot GetType(String) Then
            e.Value = Val(e.Value)
        End If
    End Sub
#End Region
#End Region
#Region "EVENEMENTS ASSOCIES A LA CHECKBOX"

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
    End Sub

    Private Sub CheckBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
    End Sub

    Private Sub CheckBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.GotFocus
    End Sub

    ''' <summary>
    ''' La barre d'espace sans modificateur bascule la case à cocher
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckBox1.KeyDown
        ' Space without modifiers toggles through the MouseUp handler because AutoCheck is off.
        If (e.Alt Or e.Control Or e.Shift) = False Then
            If e.KeyCode = Keys.Space Then
                CheckBox1_MouseUp(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub CheckBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox1.MouseDown
    End Sub

    ''' <summary>
    ''' Gère le clic sur la case à cocher permettant d'activer ou de désactiver la boite de saisie
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox1.MouseUp
        ' The state flips only while this control has an active child. The lock state is then
        ' applied from the checkbox, and CheckChange is raised only on a real change.
        Dim _oldState As Boolean = _ChkCheckState

        If CheckBox1 IsNot Nothing Then
            If Me.ActiveControl IsNot Nothing Then
                _ChkCheckState = Not _ChkCheckState
                CheckBox1.Checked = _ChkCheckState
            End If
        End If

        If _ChkCheckBox = False Then Exit Sub
        If CheckBox1 Is Nothing Then Exit Sub

        ' Checking unlocks the box, restores the editable colours and moves focus into it.
        ' Unchecking locks it with the read-only colours.
        If CheckBox1.Checked Then
            _ChkActif = False
            InnerTextBox.BackColor = _BoxBackColor
            InnerTextBox.ForeColor = _BoxForeColor
            _ChkCheckState = True
            InnerTextBox.ReadOnly = _ReadOnly
            InnerTextBox.Focus()
        Else
            InnerTextBox.BackColor = _BoxReadOnlyBackColor
            InnerTextBox.ForeColor = _BoxReadOnlyForeColor
            _ChkActif = True
            _ChkCheckState = False
            InnerTextBox.ReadOnly = True
        End If

        If _oldState <> _ChkCheckState Then
            RaiseEvent CheckChange(Me, e)
        End If
    End Sub

#End Region
End Class
