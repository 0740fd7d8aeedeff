' Hosts one data-entry field built from a metadata row: Construire_Controle reads the row, derives
' the label and box geometry from the control width and XScaleFactor, and picks a generator that
' creates a single child control kept in _Control_Champ. Values come in through Set_Valeur_Champ,
' which maps DBNull and unparseable input to a per-type default, and go out through
' Get_Valeur_Champ as a string: invariant-culture numbers, "1"/"0" for booleans, element ids for
' lists. After each set, the string read back is kept as the origin, so HasChanges and
' AcceptChanges compare against and reset that snapshot. The scale factors must be assigned before
' Construire_Controle because geometry is computed only then, and Deconnecter_Evenements removes
' the handlers that the path, email and URL generators attach.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.Common
Public Class CtlSlotMetaChamp
    ''' <summary>
    ''' Owning window; the Html generator reads its slot height and the List generator fills its
    ''' elements through its metadata configuration.
    ''' </summary>
    Private _Win_Meta As claWinMeta
    Private _Num_Bloc As Integer
    Private _Num_Champ As Integer
    Private _Type_Champ As eTypeMetaChamp
    Private _Ecran_Num_Colonne As Integer
    Private _Ecran_Num_Ligne As Integer
    ''' <summary>
    ''' String snapshot of the value after the last Set_Valeur_Champ or AcceptChanges, in the same
    ''' form Get_Valeur_Champ produces, so HasChanges compares like with like.
    ''' </summary>
    Private _strOrigine As String = ""
    ''' <summary>
    ''' Set to True by every generator except the title splitter; every public value, read-only and
    ''' change method does nothing while it is False.
    ''' </summary>
    Private _Saisie_Possible As Boolean = False

    ''' <summary>
    ''' The single child control; its concrete type follows _Type_Champ, and the public methods cast
    ''' it by that type, so the two must never disagree.
    ''' </summary>
    Private _Control_Champ As Control
    ''' <summary>
    ''' Country table for phone boxes, loaded at most once per instance, on the first phone box
    ''' built.
    ''' </summary>
    Private dt_Telephone As DataTable

    ''' <summary>
    ''' Created only for file and folder path fields; the path setter uses it only when asked to
    ''' check the path.
    ''' </summary>
    Private _FSManager As ClaFileSystemManager

    ''' <summary>
    ''' Default height of 20; the combo generator overwrites it with a scaled value before sizing
    ''' its box.
    ''' </summary>
    Private _Hauteur_Controle As Integer = 20
    Private _BoxLeft_Scale As Integer
    Private _BoxWidth_Origine As Integer
    ''' <summary>
    ''' Divisor for the scaled widths; default 1 leaves widths unchanged.
    ''' </summary>
    Private _XScaleFactor As Single = 1
    Private _YScaleFactor As Single = 1

    ''' <summary>
    ''' One tooltip object per slot, used for the field tooltip and also handed to the path, email
    ''' and URL boxes.
    ''' </summary>
    Private _ToolTip As New ToolTip

#Region "Constructeurs Destructeurs"

    Public Sub New(ByVal p_Win_Meta As claWinMeta)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _Win_Meta = p_Win_Meta
        ' AutomaticDelay of 300 ms also sets the related show and reshow delays; ShowAlways lets
        ' tips appear even when the form is not active.
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Facteur d'échelle sur l'axe des X (largeur, ces unités dépendent du contexte)
    ''' </summary>
    Public Property XScaleFactor As Single
        Set(value As Single)
            ' Only read while Construire_Controle and the generators run, so a change afterwards
            ' does not resize an existing child control.
            _XScaleFactor = value
        End Set
        Get
            Return _XScaleFactor
        End Get
    End Property

    ''' <summary>
    ''' Facteur d'échelle sur l'axe des Y (hauteur, ces unités dépendent du contexte)
    ''' </summary>
    Public Property YScaleFactor As Single
        Set(value As Single)
            ' Only the combo generator uses this factor, to scale its height.
            _YScaleFactor = value
        End Set
        Get
            Return _YScaleFactor
        End Get
    End Property

    Public ReadOnly Property Num_Bloc As Integer
        Get
            Return _Num_Bloc
        End Get
    End Property
    Public ReadOnly Property Num_Champ As Integer
        Get
            Return _Num_Champ
        End Get
    End Property
    Public ReadOnly Property Ecran_Num_Colonne As Integer
        Get
            Return _Ecran_Num_Colonne
        End Get
    End Property
    Public ReadOnly Property Ecran_Num_Ligne As Integer
        Get
            Return _Ecran_Num_Ligne
        End Get
    End Property
    Public ReadOnly Property Type_Champ As eTypeMetaChamp
        Get
            Return _Type_Champ
        End Get
    End Property
    Public ReadOnly Property Saisie_Possible As Boolean
        Get
            Return _Saisie_Possible
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Construction du contrôle de saisie suivant la configuration d'un champ 
    ''' </summary>
    ''' <param name="p_row_Config">Descriptif du champ</param>
    ''' <remarks></remarks>
    Public Sub Construire_Controle(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)

        ' Copies the row's identity and layout values first, so the properties are valid even for
        ' a type that no generator handles.
        _Num_Champ = p_row_Config.num_champ
        _Ecran_Num_Colonne = p_row_Config.ecran_num_colonne
        _Ecran_Num_Ligne = p_row_Config.ecran_num_ligne

        _Type_Champ = CType(p_row_Config.type_champ, eTypeMetaChamp)
        _Num_Bloc = p_row_Config.Get_Num_Bloc

        ' The label takes roughly half the width and the box gets the rest; e.g. Width 300 gives
        ' 300/2-10 = 140 for iWidthFix, a box width of 160, and with XScaleFactor 1.25 a box left
        ' of Floor(140/1.25) = 112.
        Dim iWidthFix As Integer = Math.Floor((Me.Width / 2) - 10)
        _BoxWidth_Origine = Me.Width - iWidthFix
        _BoxLeft_Scale = Math.Floor(iWidthFix / _XScaleFactor)

        ' A type not matched by any Case creates no child, leaving _Control_Champ Nothing and
        ' _Saisie_Possible False, so the slot ignores values.
        Select Case _Type_Champ

            Case eTypeMetaChamp.TitleSplitter

                Me.f_Generer_TitleSplitter(p_row_Config)

            Case eTypeMetaChamp.Texte, eTypeMetaChamp.Integer, eTypeMetaChamp.Decimal, eTypeMetaChamp.Html, eTypeMetaChamp.CheminFichier, eTypeMetaChamp.CheminRepertoire
                Me.f_Generer_TextBox(p_row_Config)

            Case eTypeMetaChamp.DateTime, eTypeMetaChamp.Date
                Me.f_Generer_DateTimeBox(p_row_Config)

            Case eTypeMetaChamp.Boolean
                Me.f_Generer_CheckBox(p_row_Config)

            Case eTypeMetaChamp.List
                Me.f_Generer_ComboBox(p_row_Config)

            Case eTypeMetaChamp.Telephone
                Me.f_Generer_PhoneBox(p_row_Config)

            Case eTypeMetaChamp.Email
                Me.f_Generer_EmailBox(p_row_Config)

            Case eTypeMetaChamp.Url
                f_Generer_UrlBox(p_row_Config)
        End Select

        ' Runs after the generator so the tooltip can attach to the new child; it does nothing
        ' when no child was created.
        Me.f_Set_ToolTip(p_row_Config)

    End Sub

    ''' <summary>
    ''' Stocker la valeur d'un champ
    ''' </summary>
    ''' <param name="p_objValeur">Valeur du champ, du type adéquat</param>
    ''' <remarks></remarks>
    Public Sub Set_Valeur_Champ(ByVal p_objValeur As Object)

        ' Title splitters and unbuilt slots fall through without touching the origin snapshot.
        If _Saisie_Possible = True AndAlso _Control_Champ IsNot Nothing Then
            Select Case _Type_Champ
                Case eTypeMetaChamp.Texte, eTypeMetaChamp.Html
                    Me.f_Set_Valeur_Champ_String(p_objValeur)
                Case eTypeMetaChamp.Integer
                    Me.f_Set_Valeur_Champ_Integer(p_objValeur)
                Case eTypeMetaChamp.Decimal
                    Me.f_Set_Valeur_Champ_Decimal(p_objValeur)
                Case eTypeMetaChamp.DateTime, eTypeMetaChamp.Date
                    Me.f_Set_Valeur_Champ_DateTime(p_objValeur)
                Case eTypeMetaChamp.Boolean
                    Me.f_Set_Valeur_Champ_Boolean(p_objValeur)
                Case eTypeMetaChamp.List
                    Me.f_Set_Valeur_Champ_List(p_objValeur)
                Case eTypeMetaChamp.Telephone
                    Me.f_Set_Valeur_Champ_Tel(p_objValeur)
                Case eTypeMetaChamp.Email
                    Me.f_Set_Valeur_Champ_Email(p_objValeur)
                Case eTypeMetaChamp.Url
                    Me.f_Set_Valeur_Champ_Url(p_objValeur)

                ' The check flag is False when loading, so a stored path is shown as it is without
                ' hitting the file system; existence is checked only when the user clicks or
                ' browses.
                Case eTypeMetaChamp.CheminRepertoire
                    Me.f_Set_Valeur_Champ_Chemin(p_objValeur, False, False)

                Case eTypeMetaChamp.CheminFichier
                    Me.f_Set_Valeur_Champ_Chemin(p_objValeur, True, False)
            End Select

            ' Reads back through the control rather than storing the input, so the snapshot holds
            ' the control's normalized form and HasChanges stays False until the user edits.
            _strOrigine = Get_Valeur_Champ()
        End If

    End Sub

    ''' <summary>
    ''' Récupérer la valeur du champ
    ''' </summary>
    ''' <returns>Valeur du champ, au format String</returns>
    ''' <remarks></remarks>
    Public Function Get_Valeur_Champ() As String

        ' Each Case casts to the same control type that Construire_Controle created for that field
        ' type.
        If _Saisie_Possible = True AndAlso _Control_Champ IsNot Nothing Then
            Select Case _Type_Champ

                Case eTypeMetaChamp.Texte, eTypeMetaChamp.Html, eTypeMetaChamp.CheminRepertoire, eTypeMetaChamp.CheminFichier
                    Return CType(_Control_Champ, VSTextBox).BoxText

                Case eTypeMetaChamp.Integer
                    ' Invariant culture keeps "." as the decimal separator whatever the user's
                    ' locale, so stored values parse back with the invariant parsers in the
                    ' setters.
                    Return CType(_Control_Champ, VSTextBox).GetIntegerValue.ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat)

                Case eTypeMetaChamp.Decimal
                    Return CType(_Control_Champ, VSTextBox).GetDecimalValue.ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat)

                Case eTypeMetaChamp.DateTime, eTypeMetaChamp.Date
                    ' Dates are returned as text from DateTimeTools.DateTimeToISO; the DateTime
                    ' and Date types share this path.
                    Return DateTimeTools.DateTimeToISO(CType(_Control_Champ, VSDateTimeBox).BoxDate)

                Case eTypeMetaChamp.Boolean
                    ' "1"/"0" matches the Boolean setter, which checks the box only for the string
                    ' "1".
                    Return IIf(CType(_Control_Champ, VSCheckBox).Checked, "1", "0")

                Case eTypeMetaChamp.List
                    ' Returns the id_meta_list_elt of the selected element, as set by ValueMember
                    ' in the combo generator.
                    Return CType(_Control_Champ, VSComboBox).SelectedValue

                Case eTypeMetaChamp.Telephone
                    Return CType(_Control_Champ, VSPhoneTextBox).BoxText

                Case eTypeMetaChamp.Email
                    Return CType(_Control_Champ, VSEmailTextBox).BoxText

                Case eTypeMetaChamp.Url
                    Return CType(_Control_Champ, VSUrlTextBox).BoxText
            End Select
        End If

        ' Reached for non-editable slots and for any type not listed above.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Appliquer la lecture seule
    ''' </summary>
    ''' <param name="p_flag_LectureSeule">True si on souhaite faire passer le champ en lecture seule</param>
    ''' <remarks></remarks>
    Public Sub Set_Lecture_Seule(ByVal p_flag_LectureSeule As Boolean)

        If _Saisie_Possible = True AndAlso _Control_Champ IsNot Nothing Then

            Select Case _Type_Champ
                Case eTypeMetaChamp.Texte, eTypeMetaChamp.Integer, eTypeMetaChamp.Decimal, eTypeMetaChamp.Html, eTypeMetaChamp.CheminFichier, eTypeMetaChamp.CheminRepertoire
                    CType(_Control_Champ, VSTextBox).ReadOnly = p_flag_LectureSeule
                    ' The text-family boxes and the phone box also toggle their right button, so a
                    ' read-only path field cannot be changed through its browse dialog.
                    CType(_Control_Champ, VSTextBox).RbtnEnabled = Not p_flag_LectureSeule

                Case eTypeMetaChamp.DateTime, eTypeMetaChamp.Date
                    CType(_Control_Champ, VSDateTimeBox).ReadOnly = p_flag_LectureSeule

                Case eTypeMetaChamp.Boolean
                    CType(_Control_Champ, VSCheckBox).ReadOnly = p_flag_LectureSeule

                Case eTypeMetaChamp.List
                    CType(_Control_Champ, VSComboBox).ReadOnly = p_flag_LectureSeule

                Case eTypeMetaChamp.Telephone
                    CType(_Control_Champ, VSPhoneTextBox).ReadOnly = p_flag_LectureSeule
                    CType(_Control_Champ, VSPhoneTextBox).RbtnEnabled = Not p_flag_LectureSeule

                Case eTypeMetaChamp.Email
                    CType(_Control_Champ, VSEmailTextBox).ReadOnly = p_flag_LectureSeule

                Case eTypeMetaChamp.Url
                    CType(_Control_Champ, VSUrlTextBox).ReadOnly = p_flag_LectureSeule
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Déconnecter les événements
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Deconnecter_Evenements()

        ' Only the path, email and URL types have handlers to remove; any exception, for instance
        ' from a slot whose child was never built, is ignored.
        Try
            Select Case _Type_Champ
                Case eTypeMetaChamp.CheminFichier, eTypeMetaChamp.CheminRepertoire
                    RemoveHandler CType(_Control_Champ, VSTextBox).LeftButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Gauche
                    RemoveHandler CType(_Control_Champ, VSTextBox).RightButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Droit
                    RemoveHandler CType(_Control_Champ, VSTextBox).ValidatingValue, AddressOf Me.f_Evenement_Validating


                Case eTypeMetaChamp.Email
                    RemoveHandler CType(_Control_Champ, VSEmailTextBox).LeftButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Gauche

                Case eTypeMetaChamp.Url
                    RemoveHandler CType(_Control_Champ, VSUrlTextBox).LeftButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Gauche

            End Select

        Catch ex As Exception

            ' on s'en moque complètement
        End Try

    End Sub

    ''' <summary>
    ''' Y-a-t-il des changements par rapport à la valeur initiale ou d'acceptation ?
    ''' </summary>
    ''' <returns>True si des changements sont intervenus</returns>
    ''' <remarks></remarks>
    Public Function HasChanges() As Boolean

        ' When the slot is not editable the function reaches its end and returns the Boolean
        ' default, False.
        If _Saisie_Possible = True AndAlso _Control_Champ IsNot Nothing Then

            Return (Get_Valeur_Champ() <> _strOrigine)

        End If

    End Function

    ''' <summary>
    ''' Accepter les changements effectués par l'utilisateur
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AcceptChanges()

        ' Call after the value has been saved, so later HasChanges calls compare against the
        ' accepted value.
        If _Saisie_Possible = True AndAlso _Control_Champ IsNot Nothing Then

            _strOrigine = Get_Valeur_Champ()

        End If

    End Sub

    ''' <summary>
    ''' Has an effect only for telephone fields and needs the phone box from Construire_Controle,
    ''' because it casts _Control_Champ.
    ''' </summary>
    Public Sub Parametrer_Pays_Telephone(p_pays As String)
        If _Type_Champ = eTypeMetaChamp.Telephone Then
            CType(_Control_Champ, VSPhoneTextBox).DefaultCountryCode = p_pays
        End If
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds a dark gray panel with a label inset by one pixel, which leaves a one-pixel gray
    ''' border; the label becomes _Control_Champ only so the tooltip can attach, and
    ''' _Saisie_Possible stays False.
    ''' </summary>
    Private Sub f_Generer_TitleSplitter(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim pctSeparateur As Panel
        Dim lblSeparateur As Label

        pctSeparateur = New Panel
        pctSeparateur.BackColor = Color.DarkGray
        pctSeparateur.Location = New Point(0, 0)
        pctSeparateur.Size = New Size(Me.Width, _Hauteur_Controle)
        Me.Controls.Add(pctSeparateur)

        lblSeparateur = New Label
        _Control_Champ = lblSeparateur
        lblSeparateur.Location = New Point(1, 1)
        lblSeparateur.Size = New Size(Me.Width - 2, _Hauteur_Controle - 2)
        ' cod_couleur is read as a packed 32-bit ARGB value, so its top byte sets the label's
        ' alpha.
        lblSeparateur.BackColor = Color.FromArgb(p_row_Config.cod_couleur)
        lblSeparateur.Text = p_row_Config.lib_champ
        lblSeparateur.TextAlign = ContentAlignment.MiddleCenter
        ' Named with id_meta_champ, while the editable generators name their controls with
        ' num_champ.
        lblSeparateur.Name = "TitleSplitter_" & p_row_Config.id_meta_champ
        pctSeparateur.Controls.Add(lblSeparateur)

        Me.BackColor = Color.Transparent

        ' Keeps keyboard focus from stopping on a title, which has nothing to edit.
        Me.TabStop = False

    End Sub

    ''' <summary>
    ''' Serves plain text, Html, integer, decimal and both path types with one VSTextBox, configured
    ''' by the inner Select on the row's type.
    ''' </summary>
    Private Sub f_Generer_TextBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim txt_Champ As New VSTextBox()

        _Control_Champ = txt_Champ
        With txt_Champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .BoxLeft = _BoxLeft_Scale

            Dim iNewHeight As Integer

            .BorderStyle = BorderStyle.FixedSingle
            .BoxBackColor = SystemColors.Window
            .BoxForeColor = SystemColors.WindowText
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .LabelAlignment = StringAlignment.Near
            .ZeroValue = eTextBoxZero.ZeroYesHide

            ' The 200-character limit applies to every type built here, Html and paths included.
            .MaxLength = 200
            .Name = "txt_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ
            .TextAlign = HorizontalAlignment.Left

            Select Case p_row_Config.type_champ

                Case eTypeMetaChamp.Integer
                    .BoxDataType = eTextBoxDataType.Integer
                    ' Numeric boxes are narrower and scaled; e.g. XScaleFactor 1.25 gives
                    ' Floor(100/1.25) = 80.
                    .BoxWidth = Math.Floor(100 / _XScaleFactor)
                    .TextAlign = HorizontalAlignment.Right

                Case eTypeMetaChamp.Decimal
                    .BoxDataType = eTextBoxDataType.Decimal
                    .BoxWidth = Math.Floor(100 / _XScaleFactor)
                    .TextAlign = HorizontalAlignment.Right
                    .DecimalDigits = p_row_Config.nb_decimale
                    .ThousandsVisible = True

                Case eTypeMetaChamp.Html
                    .BoxDataType = eTextBoxDataType.[String]
                    .Multiline = True
                    .BoxWidth = _BoxWidth_Origine
                    ' Html grows to cover the extra slot rows; e.g. Hauteur_Slot 40 and Me.Height
                    ' 120 give iNewHeight 20 and a box 100 high, or 101 when the row spans 3
                    ' lines.
                    iNewHeight = _Win_Meta.Hauteur_Slot - _Hauteur_Controle
                    If p_row_Config.ecran_nb_lignes = 3 Then iNewHeight = iNewHeight - 1
                    _Control_Champ.Size = New Size(Me.Width, Me.Height - iNewHeight)

                Case eTypeMetaChamp.CheminFichier, eTypeMetaChamp.CheminRepertoire
                    .BoxDataType = eTextBoxDataType.[String]
                    .ToolTip = _ToolTip
                    .LbtnVisible = True
                    .RbtnVisible = True
                    .BoxWidth = _BoxWidth_Origine
                    ' These three handlers must match the RemoveHandler list in
                    ' Deconnecter_Evenements, or the slot stays referenced by its box after
                    ' disconnection.
                    AddHandler CType(_Control_Champ, VSTextBox).LeftButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Gauche
                    AddHandler CType(_Control_Champ, VSTextBox).RightButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Droit
                    AddHandler CType(_Control_Champ, VSTextBox).ValidatingValue, AddressOf Me.f_Evenement_Validating
                    ' Needed by f_Set_Valeur_Champ_Chemin whenever it checks a path, which happens
                    ' on every button click and dialog choice.
                    _FSManager = New ClaFileSystemManager()
                ' Texte and any other type that reaches this generator become a plain string box.
                Case Else     ' Text
                    .BoxDataType = eTextBoxDataType.[String]
                    .BoxWidth = _BoxWidth_Origine

            End Select

        End With

        Me.Controls.Add(txt_Champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

    End Sub

    ''' <summary>
    ''' One date box handles DateTime and Date; only its BoxDataType differs.
    ''' </summary>
    Private Sub f_Generer_DateTimeBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim dat_champ As New VSDateTimeBox()

        _Control_Champ = dat_champ
        With dat_champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .BoxLeft = _BoxLeft_Scale
            ' Date and time part widths scale with X; e.g. XScaleFactor 2 gives 37 and 18.
            .BoxWidth = Math.Floor(74 / _XScaleFactor)
            .TimeBoxWidth = Math.Floor(36 / _XScaleFactor)

            .BorderStyle = BorderStyle.FixedSingle
            .BoxBackColor = SystemColors.Window
            .BoxForeColor = SystemColors.WindowText
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .LabelAlignment = StringAlignment.Near
            .TextAlign = HorizontalAlignment.Left
            .Name = "dat_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ
            .CalShowWeekNumbers = True

            Select Case p_row_Config.type_champ

                Case eTypeMetaChamp.DateTime
                    .BoxDataType = eDateTimeBoxDataType.[DateTime]

                ' Date and any other type routed here get the date-only mode.
                Case Else     ' Date
                    .BoxDataType = eDateTimeBoxDataType.Date

            End Select

        End With

        Me.Controls.Add(dat_champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

    End Sub

    Private Sub f_Generer_PhoneBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim phone_champ As New VSPhoneTextBox()

        _Control_Champ = phone_champ
        With phone_champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .BoxLeft = _BoxLeft_Scale
            .BoxWidth = _BoxWidth_Origine
            .BorderStyle = BorderStyle.FixedSingle
            .BoxBackColor = SystemColors.Window
            .BoxForeColor = SystemColors.WindowText
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .LabelAlignment = StringAlignment.Near
            .Name = "txt_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ
            .RbtnVisible = True
            ' Loaded from xml\phone.xml under the startup folder; if the load returns Nothing,
            ' CountryTable is left unset.
            If dt_Telephone Is Nothing Then dt_Telephone = VSPhoneTextBox.LoadCountryTable(Application.StartupPath & "\xml\phone.xml")
            If dt_Telephone IsNot Nothing Then phone_champ.CountryTable = dt_Telephone
        End With

        Me.Controls.Add(phone_champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

    End Sub

    Private Sub f_Generer_EmailBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim email_champ As New VSEmailTextBox()

        _Control_Champ = email_champ
        With email_champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .BoxLeft = _BoxLeft_Scale
            .BoxWidth = _BoxWidth_Origine
            .BorderStyle = BorderStyle.FixedSingle
            .BoxBackColor = SystemColors.Window
            .BoxForeColor = SystemColors.WindowText
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .LabelAlignment = StringAlignment.Near
            .Name = "txt_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ
            .LbtnVisible = True : .ToolTip = _ToolTip
            email_champ.ShowMessageBoxOnError = False

        End With

        Me.Controls.Add(email_champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

        ' Attached after the box is added to the slot; Deconnecter_Evenements removes it.
        AddHandler CType(_Control_Champ, VSEmailTextBox).LeftButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Gauche

    End Sub

    Private Sub f_Generer_UrlBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim url_champ As New VSUrlTextBox()

        _Control_Champ = url_champ
        With url_champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .BoxLeft = _BoxLeft_Scale
            .BoxWidth = _BoxWidth_Origine
            .BorderStyle = BorderStyle.FixedSingle
            .BoxBackColor = SystemColors.Window
            .BoxForeColor = SystemColors.WindowText
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .LabelAlignment = StringAlignment.Near
            .Name = "txt_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ
            .LbtnVisible = True : .ToolTip = _ToolTip

        End With

        Me.Controls.Add(url_champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

        ' The URL left button shares the same handler as email and paths, which branches on
        ' _Type_Champ.
        AddHandler CType(_Control_Champ, VSUrlTextBox).LeftButtonClick, AddressOf Me.f_Evenement_Clic_Btn_Gauche

    End Sub

    ''' <summary>
    ''' Builds a combo filled with the list elements of the row's id_meta_list, displaying
    ''' lib_meta_list_elt and returning id_meta_list_elt as the value.
    ''' </summary>
    Private Sub f_Generer_ComboBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim ds_MetaListElt As New dsMetaListElt0
        Dim dt_MetaListElt As dsMetaListElt0.crmp_meta_list_eltDataTable
        Dim cbo_champ As New VSComboBox()

        _Control_Champ = cbo_champ

        ' Combos get their own scaled height, rounded up; e.g. YScaleFactor 1.1 gives
        ' Ceiling(23.1) = 24.
        _Hauteur_Controle = Math.Ceiling(21 * _YScaleFactor)

        With cbo_champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .BoxLeft = _BoxLeft_Scale
            .BoxWidth = _BoxWidth_Origine
            .BoxBackColor = SystemColors.Window
            .BoxForeColor = SystemColors.WindowText
            .LabelAlignment = StringAlignment.Near
            .Name = "cbo_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ

            _Win_Meta.App_MetaConfig.Fill_Liste_Meta_Elt_ByList(ds_MetaListElt, p_row_Config.id_meta_list)
            ' Copy gives the combo its own table with the same rows, detached from the temporary
            ' dataset.
            dt_MetaListElt = ds_MetaListElt.crmp_meta_list_elt.Copy()
            .DataSource = dt_MetaListElt
            .DisplayMember = "lib_meta_list_elt"
            .ValueMember = "id_meta_list_elt"

            ' Preselects the first element, so a fresh slot reads back the first element's id.
            .SelectedIndex = 0

        End With

        Me.Controls.Add(cbo_champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

    End Sub

    ''' <summary>
    ''' Check boxes take the full width with no separate box position or read-only colours.
    ''' </summary>
    Private Sub f_Generer_CheckBox(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)
        Dim chk_champ As New VSCheckBox()

        _Control_Champ = chk_champ
        With chk_champ
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, _Hauteur_Controle)
            .LabelAlignment = StringAlignment.Near
            .Name = "chk_champ_" & p_row_Config.num_champ
            .LabelText = p_row_Config.lib_champ
        End With

        Me.Controls.Add(chk_champ)

        Me.BackColor = Color.Transparent

        _Saisie_Possible = True

    End Sub

    Private Sub f_Set_ToolTip(ByVal p_row_Config As dsMetaChamp0.crmp_meta_champRow)

        If _Control_Champ IsNot Nothing Then
            ' The memo text is preferred as the tip; a blank memo falls back to the field's label.
            If Not String.IsNullOrWhiteSpace(p_row_Config.memo_champ) Then
                _ToolTip.SetToolTip(_Control_Champ, p_row_Config.memo_champ)
            Else
                _ToolTip.SetToolTip(_Control_Champ, p_row_Config.lib_champ)
            End If

        End If
    End Sub

    ''' <summary>
    ''' DBNull becomes an empty string; any other value is passed to the box unchanged.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_String(ByVal p_objValeur As Object)
        If IsDBNull(p_objValeur) Then p_objValeur = String.Empty
        CType(_Control_Champ, VSTextBox).Value = p_objValeur
    End Sub

    ''' <summary>
    ''' Tries an invariant integer parse, then a decimal parse with commas turned into points,
    ''' flooring the result; e.g. "12,9" fails the first parse, becomes 12.9 and then 12, "-3.5"
    ''' floors to -4, and text that parses neither way gives 0.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_Integer(ByVal p_objValeur As Object)
        Dim iValeur As Integer

        If IsDBNull(p_objValeur) Then
            iValeur = 0
        Else
            If Not Integer.TryParse(p_objValeur, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture.NumberFormat, iValeur) Then
                Dim decValeur As Decimal

                If Decimal.TryParse(p_objValeur.ToString.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture.NumberFormat, decValeur) Then
                    iValeur = Math.Floor(decValeur)
                Else
                    iValeur = 0
                End If
            End If
        End If

        CType(_Control_Champ, VSTextBox).SetValue(iValeur)

    End Sub

    ''' <summary>
    ''' Commas are replaced only after an invariant parse fails; e.g. "3,75" becomes 3.75, while
    ''' "1,234.5" becomes "1.234.5", fails again and gives 0.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_Decimal(ByVal p_objValeur As Object)
        Dim decValeur As Decimal

        If IsDBNull(p_objValeur) Then
            decValeur = 0
        Else
            If Not Decimal.TryParse(p_objValeur, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture.NumberFormat, decValeur) Then
                If Not Decimal.TryParse(p_objValeur.ToString.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture.NumberFormat, decValeur) Then
                    decValeur = 0
                End If
            End If
        End If

        CType(_Control_Champ, VSTextBox).SetValue(decValeur)

    End Sub

    ''' <summary>
    ''' Date.TryParse is given no format provider, so it uses the current culture, unlike the
    ''' numeric setters; DBNull and unparseable text both clear the date.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_DateTime(ByVal p_objValeur As Object)
        Dim datValeur As Date

        If IsDBNull(p_objValeur) Then
            CType(_Control_Champ, VSDateTimeBox).SetNullDate()
        Else
            If Not Date.TryParse(p_objValeur, datValeur) Then
                CType(_Control_Champ, VSDateTimeBox).SetNullDate()
            Else
                CType(_Control_Champ, VSDateTimeBox).BoxDate = datValeur
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the exact string "1" checks the box; any other text, including "True" from a Boolean
    ''' value, leaves it unchecked.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_Boolean(ByVal p_objValeur As Object)
        Dim strValeur As String

        If IsDBNull(p_objValeur) Then
            strValeur = "0"
        Else
            strValeur = p_objValeur.ToString
        End If

        CType(_Control_Champ, VSCheckBox).Checked = (strValeur = "1")

    End Sub

    ''' <summary>
    ''' DBNull or a value that is not an integer selects the first element; otherwise the element is
    ''' selected by its id.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_List(ByVal p_objValeur As Object)
        Dim idValeur As Integer

        If IsDBNull(p_objValeur) Then
            CType(_Control_Champ, VSComboBox).SelectedIndex = 0
        Else
            If Not Integer.TryParse(p_objValeur, idValeur) Then
                CType(_Control_Champ, VSComboBox).SelectedIndex = 0
            Else
                CType(_Control_Champ, VSComboBox).SelectValue(idValeur)
            End If
        End If

    End Sub

    Private Sub f_Set_Valeur_Champ_Tel(ByVal p_objValeur As Object)

        If IsDBNull(p_objValeur) Then p_objValeur = String.Empty

        CType(_Control_Champ, VSPhoneTextBox).Value = p_objValeur

    End Sub

    Private Sub f_Set_Valeur_Champ_Email(ByVal p_objValeur As Object)

        If IsDBNull(p_objValeur) Then p_objValeur = String.Empty

        CType(_Control_Champ, VSEmailTextBox).Text = p_objValeur
    End Sub

    Private Sub f_Set_Valeur_Champ_Url(ByVal p_objValeur As Object)

        If IsDBNull(p_objValeur) Then p_objValeur = String.Empty

        CType(_Control_Champ, VSUrlTextBox).Text = p_objValeur

    End Sub

    ''' <summary>
    ''' Without the check flag, a non-empty path only enables the left button; with it, the path is
    ''' converted to UNC form and tested as a file or folder according to p_flag_fichier, and a
    ''' match replaces the text with the UNC path while a miss disables the button and tints the box
    ''' salmon.
    ''' </summary>
    Private Sub f_Set_Valeur_Champ_Chemin(ByVal p_objValeur As Object, ByVal p_flag_fichier As Boolean, ByVal p_flag_controler As Boolean)
        Dim strValeur As String
        Dim strChemin As String = ""
        Dim existe As Boolean = False

        If IsDBNull(p_objValeur) Then
            p_objValeur = String.Empty
            strValeur = String.Empty
        Else
            strValeur = p_objValeur.ToString
        End If

        ' Set before any check, so a path that fails the check stays visible for the user to
        ' correct.
        CType(_Control_Champ, VSTextBox).Value = p_objValeur

        If String.IsNullOrWhiteSpace(strValeur) Then
            CType(_Control_Champ, VSTextBox).LbtnEnabled = False
            CType(_Control_Champ, VSTextBox).BoxBackColor = SystemColors.Window
        Else
            If p_flag_controler Then

                ' If the UNC conversion fails, existe stays False and the path is handled as
                ' missing.
                If _FSManager.TryConvertToUNC(strValeur, strChemin) Then
                    If p_flag_fichier Then
                        existe = My.Computer.FileSystem.FileExists(strChemin)
                    Else
                        existe = My.Computer.FileSystem.DirectoryExists(strChemin)
                    End If
                End If

                If existe Then
                    CType(_Control_Champ, VSTextBox).Value = strChemin
                    CType(_Control_Champ, VSTextBox).LbtnEnabled = True
                    CType(_Control_Champ, VSTextBox).BoxBackColor = SystemColors.Window
                Else
                    CType(_Control_Champ, VSTextBox).LbtnEnabled = False
                    CType(_Control_Champ, VSTextBox).BoxBackColor = Color.LightSalmon
                End If

            Else
                CType(_Control_Champ, VSTextBox).LbtnEnabled = True
                CType(_Control_Champ, VSTextBox).BoxBackColor = SystemColors.Window
            End If
        End If

    End Sub

#End Region

#Region "Private Events Handling"
    Private Sub f_Evenement_Validating(sender As Object, e As VSCancelEventArgs)
        Dim strValeur As String
        Dim strChemin As String

        If _Saisie_Possible = True Then

            Select Case _Type_Champ
                Case eTypeMetaChamp.CheminRepertoire, eTypeMetaChamp.CheminFichier
                    strValeur = e.Value.ToString
                    Dim regexPath As New System.Text.RegularExpressions.Regex("\<file\:(\/)*(.*)\>")
                    Dim matchPath As System.Text.RegularExpressions.Match = regexPath.Match(strValeur)
                    If matchPath.Success Then
                        strChemin = Uri.UnescapeDataString(matchPath.Groups(2).Value)
                        CType(sender, VSTextBox).BoxText = strChemin
                    End If

                Case Else ' rien à faire avec les autres valeurs à ce stade
            End Select

        End If
    End Sub

    ''' <summary>
    ''' For email, a non-empty address opens a new message; for a URL the text is started as a
    ''' process, and errors are ignored; for paths the text is checked first, which may rewrite it
    ''' to UNC form, and is then read again before opening.
    ''' </summary>
    Private Sub f_Evenement_Clic_Btn_Gauche(ByVal sender As Object, ByVal e As EventArgs)

        Select Case _Type_Champ
            Case eTypeMetaChamp.Email

                ' sender is typed Object, so BoxText is resolved late-bound at run time.
                If sender.BoxText.Length > 0 Then
                    claMailService.Nouveau_Message(sender.BoxText)
                End If

            Case eTypeMetaChamp.Url

                If sender.BoxText.Length > 0 Then
                    Try
                        Process.Start(CType(sender, VSTextBox).BoxText)
                    Catch
                    End Try
                End If

            Case eTypeMetaChamp.Telephone

            Case eTypeMetaChamp.CheminRepertoire
                f_Set_Valeur_Champ_Chemin(CType(sender, VSTextBox).BoxText, False, True)

                If sender.BoxText.Length > 0 Then
                    If My.Computer.FileSystem.DirectoryExists(CType(sender, VSTextBox).BoxText) Then
                        Try
                            ' Wait set to True makes the call block until the launched Explorer
                            ' process exits.
                            Shell("Explorer.exe  """ & CType(sender, VSTextBox).BoxText & """", AppWinStyle.NormalFocus, True)
                        Catch
                        End Try
                    Else
                        MessageBox.Show(g_Local.GetText(Asy.IdRes, "_#1061", "Ce répertoire n'existe pas ou n'est pas accessible."), "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If

            Case eTypeMetaChamp.CheminFichier
                f_Set_Valeur_Champ_Chemin(CType(sender, VSTextBox).BoxText, True, True)

                If sender.BoxText.Length > 0 Then
                    If My.Computer.FileSystem.FileExists(CType(sender, VSTextBox).BoxText) Then
                        Try
                            Process.Start(CType(sender, VSTextBox).BoxText)
                        Catch
                        End Try
                    Else
                        MessageBox.Show(g_Local.GetText(Asy.IdRes, "_#1214", "Ce fichier n'existe pas ou n'est pas accessible."), "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Opens a file or folder dialog seeded with the current text; a confirmed choice goes through
    ''' the path setter with checking on, so it is converted and validated like a click.
    ''' </summary>
    Private Sub f_Evenement_Clic_Btn_Droit(ByVal sender As Object, ByVal e As EventArgs)
        Dim FolderBrowserDialog1 As FolderBrowserDialog
        Dim OpenFileDialog1 As OpenFileDialog

        Select Case _Type_Champ
            Case eTypeMetaChamp.CheminFichier
                OpenFileDialog1 = New OpenFileDialog()
                OpenFileDialog1.InitialDirectory = CType(sender, VSTextBox).BoxText
                If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    f_Set_Valeur_Champ_Chemin(OpenFileDialog1.FileName, True, True)
                End If
            Case eTypeMetaChamp.CheminRepertoire
                FolderBrowserDialog1 = New FolderBrowserDialog()
                FolderBrowserDialog1.SelectedPath = CType(sender, VSTextBox).BoxText
                If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    f_Set_Valeur_Champ_Chemin(FolderBrowserDialog1.SelectedPath, False, True)
                End If
        End Select
    End Sub

#End Region

End Class
