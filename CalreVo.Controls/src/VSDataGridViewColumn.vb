' A DataGridView column that holds display settings such as units, decimal count, thousands
' grouping, zero and null handling and a minimum date, and turns raw cell values into text through
' FormatCell. FormatCell builds a .NET format string with ShowFormat and caches it in strFormat,
' with bolJoinColumn marking it as built. It then sends the value to a helper chosen by
' ColumnType. Only the cell-template constructor sets up the header cell, the string format and
' the list, colour and sort defaults. The column also holds a lookup list with index search and
' wrap-around stepping, relation names from which RelationActive is derived, and a minimum width
' used by GetPreferredWidth.
Imports System.ComponentModel


Public Class VSDataGridViewColumn
    Inherits DataGridViewColumn

#Region "Variables membres"
    '********************************************************************************************
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ShowFormat reads this to choose the grouped "#,##0" pattern over "0". The ThousandsVisible
    ''' setter also clears bolJoinColumn so the pattern is rebuilt.
    ''' </summary>
    Private bolAfficherMillier As Boolean = False ' Afficher les milliers (icm: Cacher) (P)

    Private strLeftUnit As String  ' Unité à gauche (P)
    Private strRightUnit As String ' Unité à droite (P)
    ''' <summary>
    ''' ShowFormat caches the format string here, and the Integer, Decimal and Date helpers pass it
    ''' to ToString. It is empty for other column types.
    ''' </summary>
    Private strFormat As String
    ''' <summary>
    ''' Decides both the CellTemplate format set in the ColumnType setter and the helper that
    ''' FormatCell dispatches to.
    ''' </summary>
    Private tColType As eTextBoxColumnType
    Private tDataColumnType As Type
    Private intNbDecimal As Integer   ' Nb Décimal (P)
    ''' <summary>
    ''' True once ShowFormat has built strFormat, and FormatCell rebuilds only while it is False.
    ''' Only the constructors and the ThousandsVisible, LeftUnit and RightUnit setters set it False.
    ''' Changes made through other setters, such as DecimalDigits or ColumnType, are picked up only
    ''' after one of those runs.
    ''' </summary>
    Private bolJoinColumn As Boolean
    Private tZeroValue As eTextBoxZero
    ''' <summary>
    ''' DateTimeFormat shows dates equal to this value as blank. If it is never set it holds the
    ''' Date default, midnight of 1 January in year 1.
    ''' </summary>
    Private dtMinDate As Date
    Private bolSumVisible As Boolean
    Private bolDBNullVisible As Boolean

    Private liImageNormale As ImageList
    Private liImageSelection As ImageList
    ''' <summary>
    ''' Assigned only in the cell-template constructor. TextAlignment and LineAlignment read it.
    ''' </summary>
    Protected _StringFormat As System.Drawing.StringFormat

    Private strLibColonneExport As String
    Private bVisibleExport As Boolean
    Protected _ValueVisible As Boolean

    Private bVisibleFiltrage As Boolean

    Private strAdditionnableLeftText As String
    Private strAdditionnableRightText As String
    Private objMaxValue As Object

    Private bolAutosize As Boolean
    ''' <summary>
    ''' Lower bound for the width GetPreferredWidth returns in the auto-size modes. Both
    ''' constructors start it at 0.
    ''' </summary>
    Private intAutoRedimCol As Integer

    Private strRelationName As String
    Private strRelationField As String
    ''' <summary>
    ''' ClearJoinColumn derives this from RelationName and ColumnRelationName. Nothing else assigns
    ''' it.
    ''' </summary>
    Private bolRelationActive As Boolean

    ''' <summary>
    ''' Nothing until List is assigned. While it is Nothing, FindIndexList and GetNextIndexList
    ''' return -1.
    ''' </summary>
    Private listData As List(Of VSDataGridViewItemDataSource)

    Private bolBascule As Boolean
    Private bolListUserInput As Boolean

    Private bolSelectable As Boolean
    Private bolSelected As Boolean
    Private tBackGroundColorType As VSDataGridViewBackGroundColorType
    Private tBackGroundColorReference As VSDataGridViewBackGroundColorReference

    Private strBackGroundColorFieldReference As String
    Private strBackGroundColorRelationReference As String
    Private strBackGroundColorColumnReference As String
    Private bolCopied As Boolean
    ''' <summary>
    ''' Backing field of the AutoSizeWidth property.
    ''' </summary>
    Private bolSortAsInteger As Boolean
    Private bolEditOnSelect As Boolean

    ''' <summary>
    ''' The cell-template constructor sets this and e_OriginalDisplayIndex to -1. The other
    ''' constructors leave both at 0.
    ''' </summary>
    Private e_SortedLinkColumn As Integer
    Private e_OriginalDisplayIndex As Integer

    Private bolMoveable As Boolean

#End Region

#Region "Creation objet et initialisation"

    <DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As IContainer)
        ' Runs the parameterless constructor before registering, so the component container and
        ' the field defaults exist first.
        Me.New()
        Container.Add(Me)
    End Sub

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        ' Only the unit, export, sum and size defaults are set here. The cell template, header
        ' cell, _StringFormat, list and colour fields keep their base or .NET defaults, so
        ' AllowUserInput, Selectable and Moveable read False here but True after the cell-template
        ' constructor.
        Me._ValueVisible = True

        Me.strLeftUnit = ""                                   ' (P)
        Me.strRightUnit = ""                                  ' (P)
        Me.strFormat = ""
        Me.liImageNormale = New ImageList
        Me.liImageSelection = New ImageList

        Me.strLibColonneExport = ""
        Me.bVisibleExport = True
        Me.bVisibleFiltrage = True

        Me.bolJoinColumn = False
        Me.bolSumVisible = False
        Me.bolDBNullVisible = False

        strAdditionnableLeftText = ""                        ' (P)
        strAdditionnableRightText = ""                       ' (P)
        objMaxValue = Nothing                             ' (P)

        bolAutosize = False
        intAutoRedimCol = 0
    End Sub

    ''' <summary>
    ''' Releases the designer container and the image lists here before handing off to the base column.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed resources are released only on an explicit dispose. On the finaliser path only
        ' the base class runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (liImageNormale Is Nothing) Then
                liImageNormale.Dispose()
            End If
            If Not (liImageSelection Is Nothing) Then
                liImageSelection.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
    End Sub

    Public Sub New(ByRef p_CellTemplate As VsDataGridViewCell)
        MyBase.New()

        Me.strLeftUnit = ""                                   ' (P)
        Me.strRightUnit = ""                                  ' (P)
        Me.strFormat = ""
        Me.bolJoinColumn = False
        Me.bolSumVisible = False
        Me.bolDBNullVisible = False
        Me.liImageNormale = New ImageList
        Me.liImageSelection = New ImageList

        Me.strLibColonneExport = ""
        Me.bVisibleExport = True
        Me._ValueVisible = True
        Me.bVisibleFiltrage = True

        strAdditionnableLeftText = ""                        ' (P)
        strAdditionnableRightText = ""                       ' (P)
        objMaxValue = Nothing                             ' (P)

        bolAutosize = False
        intAutoRedimCol = 0

        ' CellTemplate must be set before anything that touches CellTemplate.Style, such as the
        ' ColumnType setter or the DefaultBackColor setter.
        CellTemplate = p_CellTemplate

        'This call is required by the Component Designer.
        InitializeComponent()
        ' LineAlignment later changes this object in place.
        Me._StringFormat = System.Drawing.StringFormat.GenericDefault

        ' GetHeaderCell casts HeaderCell to this type, so it relies on this assignment.
        Me.HeaderCell = New VsDataGridViewColumnHeaderCell
        Me.listData = Nothing
        Me.bolBascule = False
        Me.bolListUserInput = True
        Me.tBackGroundColorType = VSDataGridViewBackGroundColorType.Standard
        Me.bolSelectable = True
        Me.bolSortAsInteger = False
        Me.bolEditOnSelect = False
        Me.e_SortedLinkColumn = -1
        Me.e_OriginalDisplayIndex = -1

        Moveable = True

    End Sub

    ''' <summary>
    ''' This overload releases the header cell and the cell template, then runs the base
    ''' disposal. Afterwards CellTemplate is Nothing, so DefaultBackColor falls back to its
    ''' fixed grey, and ColumnType and Format cannot be used.
    ''' </summary>
    Public Overloads Sub Dispose()
        If Not Me.HeaderCell Is Nothing Then
            Me.HeaderCell.Dispose()
            Me.HeaderCell = Nothing
        End If
        If Not Me.CellTemplate Is Nothing Then
            Me.CellTemplate.Dispose()
            Me.CellTemplate = Nothing
        End If
        MyBase.Dispose()
    End Sub


    Public Property Moveable() As Boolean
        Get
            Return bolMoveable
        End Get
        Set(ByVal Value As Boolean)
            bolMoveable = Value
        End Set
    End Property


    Public Property DefaultBackColor() As Color
        Get
            ' Color.Empty counts as unset, so a template with no back colour of its own reports
            ' the fallback instead of Empty.
            If Not CellTemplate Is Nothing AndAlso CellTemplate.Style.BackColor <> Color.Empty Then
                Return CellTemplate.Style.BackColor
            Else
                Return Color.FromArgb(255, 240, 240, 240)
            End If
        End Get
        Set(ByVal Value As Color)
            ' With no template, the assigned colour is dropped and the getter keeps returning the
            ' fallback.
            If Not CellTemplate Is Nothing Then
                CellTemplate.Style.BackColor = Value
            End If
        End Set
    End Property

    Public Property ExportFormat() As String
        Get
            Return strLibColonneExport
        End Get

        Set(ByVal Value As String)
            strLibColonneExport = Value
        End Set
    End Property

    Public Property ExportVisible() As Boolean
        Get
            Return bVisibleExport
        End Get

        Set(ByVal Value As Boolean)
            bVisibleExport = Value
        End Set
    End Property

    Public Property EditOnSelect() As Boolean
        Get
            Return bolEditOnSelect
        End Get

        Set(ByVal Value As Boolean)
            bolEditOnSelect = Value
        End Set
    End Property

    'Type de cellule 
    Public Property ColumnType() As eTextBoxColumnType
        Get
            Return tColType
        End Get

        Set(ByVal Value As eTextBoxColumnType)
            ' Each column type sets DataColumnType and a format on CellTemplate.Style, so
            ' CellTemplate must not be Nothing. These formats are separate from the strFormat that
            ' FormatCell uses, and this setter does not clear bolJoinColumn.
            tColType = Value

            Select Case tColType
                Case eTextBoxColumnType.Boolean
                    Me.DataColumnType = System.Type.GetType("System.Boolean")
                    Me.CellTemplate.Style.Format = "yes;No"
                    Return
                Case eTextBoxColumnType.Integer
                    Me.DataColumnType = System.Type.GetType("System.Int32")
                    Me.CellTemplate.Style.Format = "D"
                    Return
                Case eTextBoxColumnType.Decimal
                    Me.DataColumnType = System.Type.GetType("System.Decimal")
                    Me.CellTemplate.Style.Format = "N"
                    Return
                Case eTextBoxColumnType.Date
                    Me.DataColumnType = System.Type.GetType("System.DateTime")
                    Me.CellTemplate.Style.Format = "d"
                    Return
                Case eTextBoxColumnType.DateTime
                    Me.DataColumnType = System.Type.GetType("System.DateTime")
                    Me.CellTemplate.Style.Format = "dd/MM/yyyy HH:mm"
                    Return
                Case eTextBoxColumnType.MinTimeSpan
                    Me.DataColumnType = System.Type.GetType("System.DateTime")
                    Me.CellTemplate.Style.Format = "HH:mm"
                    Return
                Case eTextBoxColumnType.IntTimeSpan
                    Me.DataColumnType = System.Type.GetType("System.Int32")
                    Me.CellTemplate.Style.Format = ""
                    Return
                ' Pourcent is grouped with Text and gives the same result as Case Else: String
                ' type and an empty format.
                Case eTextBoxColumnType.Pourcent, eTextBoxColumnType.Text
                    Me.DataColumnType = System.Type.GetType("System.String")
                    Me.CellTemplate.Style.Format = ""
                    Return
                Case Else
                    Me.DataColumnType = System.Type.GetType("System.String")
                    Me.CellTemplate.Style.Format = ""
            End Select
        End Set
    End Property

    Public Property Format() As String
        Get
            ' Reads and writes CellTemplate.Style.Format, the value the ColumnType setter fills.
            ' ShowFormat checks DefaultCellStyle.Format instead.
            Return CellTemplate.Style.Format
        End Get
        Set(ByVal Value As String)
            CellTemplate.Style.Format = Value
        End Set
    End Property

    Public Property DataColumnType() As System.Type
        Get
            Return tDataColumnType
        End Get

        Set(ByVal Value As System.Type)
            tDataColumnType = Value
        End Set
    End Property
    'Nombre de décimal
    Public Property DecimalDigits() As Integer
        Get
            Return intNbDecimal
        End Get

        Set(ByVal Value As Integer)
            ' Values outside 0 to 10 reset the count to 0 rather than being clamped. For example,
            ' 12 gives 0 digits, not 10.
            If Value >= 0 And Value <= 10 Then
                intNbDecimal = Value
            Else
                intNbDecimal = 0
            End If
        End Set
    End Property
    Public Property ZeroValue() As eTextBoxZero
        Get
            Return tZeroValue
        End Get
        Set(ByVal value As eTextBoxZero)
            tZeroValue = value
        End Set
    End Property
    Public Property ThousandsVisible() As Boolean
        Get
            Return bolAfficherMillier
        End Get
        Set(ByVal Value As Boolean)
            bolAfficherMillier = Value
            bolJoinColumn = False
        End Set
    End Property
    'Montrer la somme de la colonne dans la pied de page
    Public Property SumVisible() As Boolean
        Get
            Return bolSumVisible
        End Get
        Set(ByVal Value As Boolean)
            bolSumVisible = Value
        End Set
    End Property
    'Texte paramétrable pour la gauche de la somme dans le pied de page
    Public Property SumLeftText() As String
        Get
            Return strAdditionnableLeftText
        End Get

        Set(ByVal Value As String)
            strAdditionnableLeftText = Value
        End Set
    End Property
    'Texte paramétrable pour la droite de la somme dans le pied de page
    Public Property SumRightText() As String
        Get
            Return strAdditionnableRightText
        End Get

        Set(ByVal Value As String)
            strAdditionnableRightText = Value
        End Set
    End Property
    'Valeur max de la cellule
    Public Property MaxValue() As Object
        Get
            Return objMaxValue
        End Get
        Set(ByVal value As Object)
            objMaxValue = value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter. Of the two alignments, only LineAlignment can be changed through the column.
    ''' </summary>
    Public ReadOnly Property TextAlignment() As StringAlignment
        Get
            Return _StringFormat.Alignment
        End Get
    End Property

    Public Property LineAlignment() As StringAlignment
        Get
            Return _StringFormat.LineAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            _StringFormat.LineAlignment = Value
        End Set
    End Property

    Public Property Autosize() As Boolean
        Get
            Return bolAutosize
        End Get
        Set(ByVal Value As Boolean)
            bolAutosize = Value
        End Set
    End Property

    Public Property AutoSizeWidth() As Boolean
        Get
            ' Stored in bolSortAsInteger. Setting True also makes the column non-resizable.
            ' Setting False leaves Resizable as it is, so it does not restore resizing.
            Return Me.bolSortAsInteger
        End Get
        Set(ByVal Value As Boolean)
            Me.bolSortAsInteger = Value
            If Value = True Then
                Me.Resizable = DataGridViewTriState.False
            End If
        End Set
    End Property
    'Unité de mesure de la cellule
    Public Property LeftUnit() As String
        Get
            Return strLeftUnit
        End Get

        Set(ByVal Value As String)
            strLeftUnit = Value
            bolJoinColumn = False
        End Set
    End Property
    Public Property RightUnit() As String
        Get
            Return strRightUnit
        End Get

        Set(ByVal Value As String)
            strRightUnit = Value
            bolJoinColumn = False
        End Set
    End Property
    'Valeur minimum de la date
    Public Property MinDate() As Date
        Get
            Return dtMinDate
        End Get
        Set(ByVal Value As Date)
            dtMinDate = Value
        End Set
    End Property
    'Montrer valeur DBNull actuel
    Public Property DBNullVisible() As Boolean
        Get
            Return bolDBNullVisible
        End Get
        Set(ByVal Value As Boolean)
            bolDBNullVisible = Value
        End Set

    End Property
    'Liste d'image à inserer dans la cell
    Public Property ListeImage() As ImageList
        Get
            Return liImageNormale
        End Get
        Set(ByVal Value As ImageList)
            liImageNormale = Value
        End Set
    End Property
    'Liste d'image à inserer dans la cell en cas de selection
    Public Property ListeImageSelection() As ImageList
        Get
            Return liImageSelection
        End Get
        Set(ByVal Value As ImageList)
            liImageSelection = Value
        End Set
    End Property
    Public Property RelationName() As String
        Get
            Return strRelationName
        End Get

        Set(ByVal Value As String)
            strRelationName = Value
            ' Recomputes RelationActive on every change, so RelationName and ColumnRelationName
            ' can be set in either order. It becomes True only once both hold non-blank text.
            Me.ClearJoinColumn()
        End Set
    End Property
    Public Property ColumnRelationName() As String
        Get
            Return strRelationField
        End Get

        Set(ByVal Value As String)
            strRelationField = Value
            Me.ClearJoinColumn()
        End Set
    End Property
    Public ReadOnly Property RelationActive() As Boolean
        Get
            Return bolRelationActive
        End Get

    End Property

    Public ReadOnly Property GetHeaderCell() As VsDataGridViewColumnHeaderCell
        Get
            ' DirectCast throws InvalidCastException unless HeaderCell is a
            ' VsDataGridViewColumnHeaderCell, which the cell-template constructor assigns.
            Return DirectCast(Me.HeaderCell, VsDataGridViewColumnHeaderCell)
        End Get
    End Property

    Public Property List() As List(Of VSDataGridViewItemDataSource)
        Get
            Return Me.listData
        End Get
        Set(ByVal Value As List(Of VSDataGridViewItemDataSource))
            Me.listData = Value
        End Set
    End Property

    Public Property Bascule() As Boolean
        Get
            Return Me.bolBascule
        End Get
        Set(ByVal Value As Boolean)
            Me.bolBascule = Value
        End Set
    End Property

    Public Property AllowUserInput() As Boolean
        Get
            Return Me.bolListUserInput
        End Get
        Set(ByVal Value As Boolean)
            Me.bolListUserInput = Value
        End Set
    End Property

    Public Property BackgroundColorType() As VSDataGridViewBackGroundColorType
        Get
            Return tBackGroundColorType
        End Get
        Set(ByVal Value As VSDataGridViewBackGroundColorType)
            tBackGroundColorType = Value
        End Set
    End Property
    Public Property BackgroundColorReference() As VSDataGridViewBackGroundColorReference
        Get
            Return tBackGroundColorReference
        End Get

        Set(ByVal Value As VSDataGridViewBackGroundColorReference)
            tBackGroundColorReference = Value
        End Set
    End Property
    Public Property BackgroundColorFieldReference() As String
        Get
            Return strBackGroundColorFieldReference
        End Get

        Set(ByVal Value As String)
            strBackGroundColorFieldReference = Value
        End Set
    End Property
    Public Property BackGroundColorRelationReference() As String
        Get
            Return strBackGroundColorRelationReference
        End Get

        Set(ByVal Value As String)
            strBackGroundColorRelationReference = Value
        End Set
    End Property
    Public Property BackGroundColorColumnReference() As Integer
        Get
            Return strBackGroundColorColumnReference
        End Get

        Set(ByVal Value As Integer)
            strBackGroundColorColumnReference = Value
        End Set
    End Property


    Public Property Selectable() As Boolean
        Get
            Return bolSelectable
        End Get

        Set(ByVal Value As Boolean)
            bolSelectable = Value
        End Set
    End Property
    Public Property Copied() As Boolean
        Get
            Return bolCopied
        End Get

        Set(ByVal Value As Boolean)
            bolCopied = Value
        End Set
    End Property
    ''' <summary>
    ''' L'image de trie est a utiliser si on a besoin de trier par une colonne lié a cette colonne 
    '''  
    ''' </summary>
    ''' <value>index de la colonne lier </value>
    ''' <returns>index de la colonne lier </returns>
    ''' <remarks>n'utiliser pas cette valeur lors de la modification de celle ci</remarks>
    Public Property SortedLinkColumn() As Integer
        Get
            Return Me.e_SortedLinkColumn
        End Get
        Set(ByVal value As Integer)
            Me.e_SortedLinkColumn = value
        End Set
    End Property
    ''' <summary>
    ''' L'image de trie est a utiliser si on a besoin de trier par une colonne lié a cette colonne 
    '''  
    ''' </summary>
    ''' <value>index originale du contrôle </value>
    ''' <returns>index originale de la colonne</returns>
    ''' <remarks>n'utiliser pas cette valeur lors de la modification de celle ci</remarks>
    Public Property OriginalDisplayIndex() As Integer
        Get
            Return Me.e_OriginalDisplayIndex
        End Get
        Set(ByVal value As Integer)
            Me.e_OriginalDisplayIndex = value
        End Set
    End Property
    'cette valeur dans le futur doit remplacer les propriétés redondante dans un Collection de valeur genre combobox
    Public Property Selected() As Boolean
        Get
            Return Me.bolSelected
        End Get
        Set(ByVal Value As Boolean)
            Me.bolSelected = Value
        End Set
    End Property

    Public Property FilterVisible() As Boolean
        Get
            Return bVisibleFiltrage
        End Get

        Set(ByVal Value As Boolean)
            bVisibleFiltrage = Value
        End Set
    End Property

#End Region


    Public Function FormatCell(ByRef p_value As Object) As String
        ' ShowFormat runs before the DBNull test, so even a null value causes the format to be
        ' built. After that it runs again only if a resetting setter has cleared bolJoinColumn.
        If Not bolJoinColumn Then
            Me.ShowFormat()
        End If
        ' A DBNull value is handled here, before any type dispatch. It gives the literal text
        ' "DBNull" only when DBNullVisible is set, and an empty string otherwise.
        If IsDBNull(p_value) Then
            If bolDBNullVisible Then
                Return ("DBNull")
            Else
                Return ("")
            End If
        End If
        ' Only Decimal, Integer, MinTimeSpan and Date get a helper. DateTime, IntTimeSpan,
        ' Boolean, Pourcent and Text fall through to CStr without any column format. Example: a
        ' Decimal column with 2 digits and right unit "kg" builds "0.00" followed by the quoted
        ' unit, so 3.5 shows as 3.50kg, with the culture's decimal separator.
        Select Case Me.tColType
            Case eTextBoxColumnType.Decimal
                Return Me.DecimalFormat(p_value)
            Case eTextBoxColumnType.Integer
                Return Me.IntegerFormat(p_value)
            Case eTextBoxColumnType.MinTimeSpan
                Return Me.MinTimeSpanFormat(p_value)
            Case eTextBoxColumnType.Date
                Return Me.DateTimeFormat(p_value)
            Case Else
                Return CStr(p_value)
        End Select
    End Function

    ''' <summary>
    ''' Retourne si trouver l'index de l'objet dans sont parent indexé
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns>-1 introuvable</returns>
    ''' <remarks>Retourne le premier de la liste</remarks>
    Public Function FindIndexList(ByVal value As Object) As Integer
        ' Compares each item's Code with value.ToString and returns the first match. Value must
        ' not be Nothing when the list has items, because ToString is called on it. The match is
        ' on text, so "1" and "01" are different codes.
        If Not listData Is Nothing Then
            For row As Integer = 0 To listData.Count - 1
                If (listData.Item(row).Code = value.ToString) Then
                    Return row
                End If
            Next
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Retourne si trouver l'objet suivant la valeur actuel de l'index
    ''' </summary>
    ''' <param name="p_indexCur"></param>
    ''' <returns>retourne le premierobjet si l'index Current est le dernier </returns>
    ''' <remarks></remarks>
    Public Function GetNextIndexList(ByVal p_indexCur As Integer) As Integer
        ' Steps forward and wraps around. With 3 items, 0 gives 1, 1 gives 2, and 2 or any larger
        ' index gives 0. An index of -1, which FindIndexList returns when nothing matches, gives
        ' 0, the first item. An empty or Nothing list gives -1.
        If Not listData Is Nothing AndAlso listData.Count > 0 Then
            If p_indexCur < Me.listData.Count - 1 Then
                Return p_indexCur + 1
            Else
                Return 0
            End If

        End If
        Return -1
    End Function

    Private Sub ClearJoinColumn()
        ' Only bolRelationActive changes here; bolJoinColumn and strFormat stay as they are.
        ' Example: RelationName "A" with ColumnRelationName " " trims to empty, so the relation is
        ' inactive.
        If Not Me.ColumnRelationName Is Nothing AndAlso Not Me.RelationName Is Nothing Then
            If Me.RelationName.Trim.Length > 0 Then
                If Me.ColumnRelationName.Trim.Length > 0 Then
                    Me.bolRelationActive = True
                Else
                    Me.bolRelationActive = False
                End If
            Else
                Me.bolRelationActive = False
            End If
        Else
            Me.bolRelationActive = False
        End If
    End Sub

#Region "Fonctions de formatage"
    '********************************************************************************************

    Private Function IntegerFormat(ByVal p_value As Object) As String
        ' IsNumeric also accepts numeric strings, which CInt then converts. CInt rounds halves to
        ' even, so 2.5 shows as 2 and 3.5 as 4. Values beyond the Integer range throw
        ' OverflowException.
        If IsNumeric(p_value) Then
            Dim tempint As Integer = CInt(p_value)
            Select Case tZeroValue
                ' Only ZeroYesHide blanks a zero. With any other ZeroValue, zero is printed
                ' through the format, for example as "0".
                Case eTextBoxZero.ZeroYesHide
                    If tempint = 0 Then
                        Return ""
                    End If
            End Select
            ' With thousands on and no units, 1234567 prints as 1,234,567 in a culture that groups
            ' with commas.
            Return (tempint.ToString(strFormat))
        Else
            Return ("")
        End If

    End Function
    Private Function DecimalFormat(ByVal p_value As Object) As String
        If IsNumeric(p_value) Then
            Dim tempdec As Decimal
            ' CDec keeps the full fraction, and ToString rounds it to the format's digits, so
            ' 2.346 with "0.00" prints 2.35.
            tempdec = CDec(p_value)
            Select Case tZeroValue
                Case eTextBoxZero.ZeroYesHide
                    If tempdec = 0 Then
                        Return ""
                    End If
            End Select
            Return (tempdec.ToString(strFormat))
        Else
            Return ("")
        End If
    End Function
    Private Function DateTimeFormat(ByVal p_value As Object) As String
        ' IsDate accepts Date values and date strings, and CDate parses strings with the current
        ' culture.
        If IsDate(p_value) Then
            Dim tempdate As Date
            tempdate = CDate(p_value)
            ' The comparison includes the time of day, so a MinDate at midnight does not blank the
            ' same day at a later hour.
            If (tempdate <> dtMinDate) Then
                Return (tempdate.ToString(strFormat))
            Else
                Return ("")
            End If
        Else
            Return ("")
        End If
    End Function
    Private Function MinTimeSpanFormat(ByVal p_value As Object) As String
        If IsNumeric(p_value) Then
            Dim tempdec As Decimal
            ' The numeric value is treated as a count of minutes.
            tempdec = CDec(p_value)
            Select Case tZeroValue
                Case eTextBoxZero.ZeroYesHide
                    If tempdec = 0 Then
                        Return ""
                    End If

            End Select
            ' FromMinutes works in Double, so fractional minutes become seconds that the Minutes
            ' part ignores. For example, 90.5 gives 1h30.
            Dim mytime As TimeSpan = TimeSpan.FromMinutes(tempdec)
            ' Days are folded into hours so spans longer than a day are not cut off. For example,
            ' 1500 minutes is 1 day and 1 hour, which gives 25h00.
            Dim totalhour As Integer = mytime.Days * 24 + mytime.Hours
            ' Under one hour only the minute count is returned, with no "h" and no padding. For
            ' example, 45 gives "45", while 135 gives "2h15" and 65 gives "1h05".
            If totalhour > 0 Then
                Return totalhour & "h" & mytime.Minutes.ToString.PadLeft(2, "0"c)
            Else
                Return "" & mytime.Minutes
            End If
        Else
            Return ("")
        End If
    End Function
#End Region


    Private Sub ShowFormat()

        ' A non-empty DefaultCellStyle.Format overrides everything built below, including units
        ' and DecimalDigits. The early return also skips setting bolJoinColumn, so this check runs
        ' on every FormatCell call.
        If Me.DefaultCellStyle.Format.Length > 0 Then
            strFormat = DefaultCellStyle.Format
            Return
        End If
        Select Case tColType
            Case eTextBoxColumnType.Integer
                'Affiche les millers (icm: cache les millers)
                If bolAfficherMillier Then
                    ' Converting the string to a Char array and back leaves the text unchanged.
                    strFormat = New String(CType("#,##0", Char()))
                Else
                    strFormat = New String(CType("0", Char()))
                End If
                If strLeftUnit.Length > 0 Then
                    ' The left unit goes in front and the right unit at the end, each quoted
                    ' with MyMod.cstrGuillemet so it prints as literal text. An empty unit adds
                    ' nothing.
                    strFormat = MyMod.cstrGuillemet + strLeftUnit + MyMod.cstrGuillemet + strFormat
                End If
                If strRightUnit.Length > 0 Then
                    strFormat += MyMod.cstrGuillemet + strRightUnit + MyMod.cstrGuillemet
                End If
            Case eTextBoxColumnType.Decimal
                'Affiche les millers (icm: cache les millers)
                If bolAfficherMillier Then
                    strFormat = New String(CType("#,##0", Char()))
                Else
                    ' "0" is followed by a decimal point and DecimalDigits zeros. For example, 2
                    ' digits give "0.00" and 0 digits give "0".
                    strFormat = New String(CType("0", Char()))
                End If
                ' The decimals are added after either grouping choice. For example, thousands on
                ' with 3 digits gives "#,##0.000". Integer columns ignore DecimalDigits.
                If intNbDecimal > 0 Then
                    strFormat += "." + New String("0"c, intNbDecimal)
                End If
                If strLeftUnit.Length > 0 Then
                    strFormat = MyMod.cstrGuillemet + strLeftUnit + MyMod.cstrGuillemet + strFormat
                End If
                If strRightUnit.Length > 0 Then
                    strFormat += MyMod.cstrGuillemet + strRightUnit + MyMod.cstrGuillemet
                End If
            Case eTextBoxColumnType.Date
                ' Date columns ignore units and use a fixed day/month/year pattern. DateTime and
                ' every other type get an empty format.
                strFormat = "dd/MM/yyyy"
            Case Else
                strFormat = ""
        End Select

        bolJoinColumn = True

    End Sub

    'Redéfinition de la fonction GetPreferredWidth (héritage)
    Public Overrides Function GetPreferredWidth(ByVal autoSizeColumnMode As System.Windows.Forms.DataGridViewAutoSizeColumnMode, ByVal fixedHeight As Boolean) As Integer

        Dim i As Integer

        ' Fill, NotSet and None return 0 from the unassigned i, without asking the base class.
        If autoSizeColumnMode <> DataGridViewAutoSizeColumnMode.Fill Then
            If autoSizeColumnMode <> DataGridViewAutoSizeColumnMode.NotSet AndAlso autoSizeColumnMode <> DataGridViewAutoSizeColumnMode.None Then
                i = MyBase.GetPreferredWidth(autoSizeColumnMode, fixedHeight)
                ' Returns the larger of the base width and intAutoRedimCol. With a floor of 100, a
                ' base width of 80 returns 100 and a base width of 120 returns 120. With the floor
                ' at 0, the base width passes through unchanged.
                If i >= intAutoRedimCol Then
                    Return i
                Else
                    Return intAutoRedimCol
                End If
            End If
        End If

        Return i

    End Function
End Class
