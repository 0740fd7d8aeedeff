Imports System.Text.RegularExpressions
Imports VSCtl10cs

''' <summary>
''' Controle d'alimentation de zone de filtre
''' </summary>
''' <remarks></remarks>
Partial Public Class VSFilterTextBox

    ''' <summary>
    ''' The engine chosen here picks the wildcard and boolean values in InitializeEngineSymbols and
    ''' the date literal shape in FormatSqlDate and FormatSqlDateTime. It also picks the wrapping in
    ''' CastColumn. Period operands in ParseDateOperand are read only when it is SQLServer.
    ''' </summary>
    Private _eEngine As eFilterTextBoxEngine = eFilterTextBoxEngine.DataSet
    ''' <summary>
    ''' Written only by BuildFilter. It is empty both when the entry is blank and when building
    ''' failed, so the Boolean that BuildFilter returns is what tells those two cases apart.
    ''' </summary>
    Private _strFilter As String = ""
    ''' <summary>
    ''' BuildFilter appends this flag to the box text when building fails. It strips the flag again
    ''' at the start of the next build, so a flagged entry can be rebuilt without the user deleting
    ''' the flag first.
    ''' </summary>
    Private _strFilterErrorFlag As String = StringTable.cmj(46194)
    ''' <summary>
    ''' May hold several column names. When it contains the table's multi-column marker, BuildFilter
    ''' hands it to BuildMultiColumnFilter, which splits it on ";".
    ''' </summary>
    Private _strColumnName As String = ""
    Private _eColumnType As eFilterTextBoxColumnType = eFilterTextBoxColumnType.String
    Private _strTableAlias As String = ""
    ''' <summary>
    ''' The wildcard, true value and false value start from table defaults. InitializeEngineSymbols
    ''' overwrites all three at every BuildFilter, so these initial values matter only before the
    ''' first build.
    ''' </summary>
    Private _strWildcard As String = StringTable.cmj(46201)
    Private _strTrueValue As String = StringTable.cmj(46199)
    Private _strFalseValue As String = StringTable.cmj(46157)
    ''' <summary>
    ''' When non-empty, BuildBooleanFilter returns this text verbatim as the whole predicate, so the
    ''' column name is not added.
    ''' </summary>
    Private _strTrueSQL As String = ""
    Private _strFalseSQL As String = ""
    ''' <summary>
    ''' Read only by BuildLikeFilter, for String columns whose value has no wildcard, no explicit
    ''' operator and no between form.
    ''' </summary>
    Private _eDefaultOperator As eFilterTextBoxOperator = eFilterTextBoxOperator.StartsWith
    ''' <summary>
    ''' When True, BuildColumnFilter splits the entry on spaces and ANDs one criterion per word
    ''' instead of reading the entry as one expression.
    ''' </summary>
    Private _bIsSpaceSeparator As Boolean = False
    Private _pickerCalendar As VSPickerCalendar
    Private _bReserved As Boolean = False
    ''' <summary>
    ''' When True, BuildColumnFilter wraps the column through CastColumn. It also switches the
    ''' boolean values and the Oracle date literals to their cast forms.
    ''' </summary>
    Private _bColumnCast As Boolean = False
    ''' <summary>
    ''' Used only by the Oracle branches with ColumnCast on. When empty, the table's default format
    ''' is used instead.
    ''' </summary>
    Private _strSQLDateFormat As String = ""
    ''' <summary>
    ''' Holds the period letter found by ParseDateOperand in the first operand that has one.
    ''' BuildRangeFilter resets it to Nothing on each call, and a later operand with a different
    ''' letter fails the range, so all bounds of one range share one period.
    ''' </summary>
    Private _chrLastSeparatorInTimeSpan As Char
    ''' <summary>
    ''' Date minimale
    ''' </summary>
    ''' <remarks></remarks>
    Private _dteMinDate As Date
    ''' <summary>
    ''' Relation name and related column. They are used only while _bHasRelation is True, and
    ''' SetRelation sets all three fields together.
    ''' </summary>
    Private _strRelation As String
    Private _strColumnRelation As String
    Private _bHasRelation As Boolean = False


    ''' <summary>
    ''' Sets the minimum date here rather than in the field initializer. The MinDate property can
    ''' replace it afterwards.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _dteMinDate = New Date(1900, 1, 1)
    End Sub


#Region "Propriétés"
    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("Chaine sql de filtrage.")> _
     Public ReadOnly Property Filter() As String
        Get
            ' Read-only. Its value comes from the last BuildFilter call and is meaningful only
            ' when that call returned True.
            Return _strFilter
        End Get
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue(" (?)")> _
    <ComponentModel.Description("Chaine de témoin d'erreur dans la chaine de filtrage.")> _
     Public Property FilterErrorFlag() As String
        Get
            ' Reading this returns whatever flag is current. Changing the flag after a failed
            ' build leaves the old flag in the box, because BuildFilter strips only the current
            ' one.
            Return _strFilterErrorFlag
        End Get
        Set(ByVal p_strFilterErrorFlag As String)
            _strFilterErrorFlag = p_strFilterErrorFlag
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
     <ComponentModel.DefaultValue("")> _
     <ComponentModel.Description("Nom de la colonne associée au contrôle.")> _
    Public Property ColumnName() As String
        Get
            ' A plain name, or several names that BuildFilter routes to the multi-column path. It
            ' is ignored while a relation is set.
            Return _strColumnName
        End Get
        Set(ByVal value As String)
            _strColumnName = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue(GetType(eFilterTextBoxColumnType), "String")> _
    <ComponentModel.Description("Type de donnée.")> _
    Public Property ColumnType() As eFilterTextBoxColumnType
        Get
            ' The column type drives almost every branch. It chooses the builder in
            ' BuildComparisonFilter and BuildListFilter, decides which characters BuildRangeFilter
            ' accepts, and decides how SetDataValue formats values.
            Return _eColumnType
        End Get
        Set(ByVal value As eFilterTextBoxColumnType)
            _eColumnType = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue(False)> _
    <ComponentModel.Description("Indique que la colonne est en réalité de type string et doit être convertie.")> _
    Public Property ColumnCast() As Boolean
        Get
            ' It is read at each BuildFilter, both by InitializeEngineSymbols and by
            ' BuildColumnFilter.
            Return _bColumnCast
        End Get
        Set(ByVal value As Boolean)
            _bColumnCast = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue(GetType(eFilterTextBoxEngine), "Dataset")> _
    <ComponentModel.Description("Moteur du support des données.")> _
    Public Property Engine() As eFilterTextBoxEngine
        Get
            ' A change of engine takes effect at the next BuildFilter, because the engine-specific
            ' symbols are re-initialized there.
            Return _eEngine
        End Get
        Set(ByVal value As eFilterTextBoxEngine)
            _eEngine = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("Alias de la table.")> _
    Public Property TableAlias() As String
        Get
            ' Prefixed to the column with a table separator by BuildColumnFilter, unless a
            ' relation is set.
            Return _strTableAlias
        End Get
        Set(ByVal value As String)
            _strTableAlias = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue(GetType(eFilterTextBoxOperator), "StartsWith")> _
    <ComponentModel.Description("Opérateur par défaut")> _
    Public Property DefaultOperator() As eFilterTextBoxOperator
        Get
            Return _eDefaultOperator
        End Get
        Set(ByVal value As eFilterTextBoxOperator)
            _eDefaultOperator = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("Format Date SQL imposé.")> _
    Public Property SQLDateFormat() As String
        Get
            ' Applies only to Oracle with ColumnCast, in both FormatSqlDate and FormatSqlDateTime.
            Return _strSQLDateFormat
        End Get
        Set(ByVal value As String)
            _strSQLDateFormat = value
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("SQL imposé pour une valeur booleenne 'False' (par ex : 'MaColonne = 0')")> _
    Public Property SQL_False() As String
        Get
            ' Used as the complete predicate for a false boolean value in place of the column
            ' comparison.
            Return _strFalseSQL
        End Get
        Set(ByVal p_strFalseSQL As String)
            _strFalseSQL = p_strFalseSQL
        End Set
    End Property
    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("SQL imposé pour une valeur booleenne 'True' (par ex : 'MaColonne > 0')")> _
    Public Property SQL_True() As String
        Get
            ' Used as the complete predicate for a true boolean value in place of the column
            ' comparison.
            Return _strTrueSQL
        End Get
        Set(ByVal p_strTrueSQL As String)
            _strTrueSQL = p_strTrueSQL
        End Set
    End Property

    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue(False)> _
    <ComponentModel.Description("Indique que le séparateur est un espace (fonctionnement particulier).")> _
    Public Property SpaceSeparator() As Boolean
        Get
            ' Read by BuildColumnFilter at each build to choose between BuildSpaceSeparatedFilter
            ' and BuildStandardFilter.
            Return _bIsSpaceSeparator
        End Get
        Set(ByVal value As Boolean)
            _bIsSpaceSeparator = value
        End Set
    End Property

    ''' <summary>
    ''' Date minimale si le filtre ne contient que =
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Category("Filtre")> _
    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("Date minimale si le filtre ne contient que =.")> _
    Public Property MinDate() As Date
        Get
            ' Used in three places: as the value of a date operand that is too short, as the
            ' operand of a bare operator, and inside the column fallback built for a bare operator
            ' on date columns.
            Return _dteMinDate
        End Get
        Set(ByVal value As Date)
            _dteMinDate = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Charger le composant si on souhaite utiliser cette possibilité
    ''' </summary>
    ''' <param name="p_strRelationName"></param>
    ''' <param name="p_strColumnRelationName"></param>
    ''' <remarks></remarks>
    Public Sub SetRelation(ByVal p_strRelationName As String, ByVal p_strColumnRelationName As String)

        ' The relation is enabled only when both names are non-blank after trimming. Otherwise it
        ' is disabled, but the previous names stay stored and unused. A Nothing argument throws at
        ' Trim.
        If p_strColumnRelationName.Trim.Length > 0 AndAlso _
            p_strRelationName.Trim.Length > 0 Then
            _strRelation = p_strRelationName
            _strColumnRelation = p_strColumnRelationName
            _bHasRelation = True
        Else
            _bHasRelation = False
        End If

    End Sub

    ''' <summary>
    ''' Tells whether the box holds one plain value rather than an expression. It is True only for
    ''' non-blank text that is either on a Boolean column or contains none of the six characters
    ''' listed below, after two table strings have been removed.
    ''' </summary>
    Public Function ContainsUniqueValue() As Boolean
        ' Any one of these characters makes the entry count as more than a single value; for
        ' example "12;13" fails because of ";".
        Dim lstrForbidenSign() As Char = {"<", ">", ";", ":", "*", "%"}
        Dim bRet As Boolean

        If String.IsNullOrEmpty(BoxText.Trim) = False Then

            'COMMENT : on vérifie si le texte contient un caractère spécial
            If _eColumnType = eFilterTextBoxColumnType.Boolean OrElse _
                BoxText.Replace(StringTable.cmj(46151), "").Replace(StringTable.cmj(46148), "").IndexOfAny(lstrForbidenSign) = -1 Then

                bRet = True

            Else

                bRet = False

            End If

        Else

            bRet = False

        End If

        Return bRet
    End Function

    Public Function GetUniqueValue() As String

        If ContainsUniqueValue() Then

            ' Removes a third table string and trailing spaces from the box text. This is not the
            ' same pair of strings removed in ContainsUniqueValue.
            Return BoxText.Replace(StringTable.cmj(46145), "").TrimEnd

        Else

            Return ""

        End If

    End Function

    ''' <summary>
    ''' Rebuilds Filter from the box text. It returns True on success or blank input, and False
    ''' after flagging the box when any builder produced the failure string.
    ''' </summary>
    Public Function BuildFilter() As Boolean

        Dim bResult As Boolean = True
        Dim strBoxText As String
        Dim strFilterResult As String

        _strFilter = ""
        strFilterResult = ""

        ' This must run before any builder, because the wildcard and boolean values depend on
        ' Engine and ColumnCast, which may have changed since the last build.
        InitializeEngineSymbols()

        'COMMENT : suppression du témoin d'erreur lors de la validation
        BoxText = BoxText.Replace(_strFilterErrorFlag, "")

        ' The builders receive this lowercased copy while the box keeps the user's case.
        ' ParseDateOperand uppercases again to read period letters.
        strBoxText = BoxText.TrimEnd.ToLower

        ' A blank entry is a success that clears the filter; nothing is flagged.
        If strBoxText.Trim.Length = 0 Then

            _strFilter = ""
            Return True

        End If

        ' Takes the multi-column path when the column name contains the table marker; otherwise
        ' the single column is built directly.
        If _strColumnName.IndexOf(StringTable.cmj(46175)) > -1 Then

            strFilterResult = BuildMultiColumnFilter(strBoxText)

        Else

            strFilterResult = BuildColumnFilter(strBoxText, _strColumnName)

        End If

        ' Only this table string counts as failure. On failure the filter stays empty, the error
        ' flag is appended to the box, and False is returned.
        If strFilterResult <> StringTable.cmj(46173) Then

            _strFilter = strFilterResult

        Else

            _strFilter = ""
            BoxText &= _strFilterErrorFlag
            bResult = False

        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Puts a value into the box, formatted by column type, and toggles on repeats. With the
    ''' default p_EraseIfEquals, setting the same value twice clears the box on the second call.
    ''' </summary>
    Public Sub SetDataValue(ByVal Text As String, Optional ByVal p_EraseIfEquals As Boolean = True)

        Select Case _eColumnType

            Case eFilterTextBoxColumnType.Date

                Text = FormatDateValue(Text)

            Case eFilterTextBoxColumnType.DateTime

                Text = FormatDateTimeValue(Text)

            Case eFilterTextBoxColumnType.MinTimeSpan, _
                eFilterTextBoxColumnType.IntTimeSpan

                Text = FormatTimeSpanValue(Text)

        End Select

        ' The comparison uses the already formatted text, so a raw value that formats to the
        ' current box text also counts as equal and clears the box.
        If p_EraseIfEquals = False OrElse Text <> BoxText Then

            BoxText = Text

        Else

            BoxText = String.Empty

        End If

    End Sub

#Region "Classes internes - Fonctionnalités"

    ''' <summary>
    ''' Reformats a value that IsDate accepts with the table's date format. Any other text, such as
    ''' a range expression, is returned unchanged.
    ''' </summary>
    Private Function FormatDateValue(ByVal p_strValue As String) As String

        Dim lstrValue As String
        Dim ldteValue As Date

        If IsDate(p_strValue) Then

            ' This assignment relies on the implicit culture-dependent string-to-Date conversion,
            ' the same one that IsDate just checked.
            ldteValue = p_strValue

            lstrValue = ldteValue.ToString(StringTable.cmj(46171))

        Else

            lstrValue = p_strValue

        End If

        Return lstrValue

    End Function

    ''' <summary>
    ''' Same as FormatDateValue, but uses the table's date-and-time format so the time of day is
    ''' kept.
    ''' </summary>
    Private Function FormatDateTimeValue(ByVal p_strValue As String) As String

        Dim lstrValue As String
        Dim ldteValue As Date

        If IsDate(p_strValue) Then

            ldteValue = p_strValue

            lstrValue = ldteValue.ToString(StringTable.cmj(46169))

        Else

            lstrValue = p_strValue

        End If

        Return lstrValue

    End Function

    ''' <summary>
    ''' Turns a number of minutes into whole hours, a table separator and two-digit minutes. Text
    ''' that is not a number is returned unchanged.
    ''' </summary>
    Private Function FormatTimeSpanValue(ByVal p_strValue As String) As String

        Dim lstrValue As String
        Dim ldblValue As Double
        Dim ltspValue As TimeSpan

        If Double.TryParse(p_strValue, ldblValue) Then

            ltspValue = TimeSpan.FromMinutes(ldblValue)

            ' Floor of TotalHours is used rather than Hours, so days fold into the hours. For
            ' example, 90 gives "1" then "30", and 1500 gives "25" then "00".
            lstrValue = Math.Floor(ltspValue.TotalHours).ToString & StringTable.cmj(46167) & ltspValue.Minutes.ToString.PadLeft(2, "0")

        Else

            lstrValue = p_strValue

        End If

        Return lstrValue

    End Function

    ''' <summary>
    ''' Sets the wildcard and the boolean values for the current engine. With ColumnCast on, both
    ''' engine branches use the same pair of boolean values; only the wildcard differs.
    ''' </summary>
    Private Sub InitializeEngineSymbols()

        Select Case _eEngine

            Case eFilterTextBoxEngine.SQLServer

                _strWildcard = StringTable.cmj(46165)

                If _bColumnCast Then

                    _strTrueValue = StringTable.cmj(46163)
                    _strFalseValue = StringTable.cmj(46127)

                Else

                    _strTrueValue = StringTable.cmj(46123)
                    _strFalseValue = StringTable.cmj(46121)

                End If

            Case Else

                _strWildcard = StringTable.cmj(46119)

                If _bColumnCast Then

                    _strTrueValue = StringTable.cmj(46163)
                    _strFalseValue = StringTable.cmj(46127)

                Else

                    _strTrueValue = StringTable.cmj(46117)
                    _strFalseValue = StringTable.cmj(46112)

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Builds the date literal for the engine. Oracle with a cast quotes the date in SQLDateFormat
    ''' or the default format, Oracle without a cast wraps it in a prefix and suffix, and every
    ''' other engine uses one delimiter on both sides.
    ''' </summary>
    Private Function FormatSqlDate(ByVal p_dteDate As Date) As String

        Select Case _eEngine

            Case eFilterTextBoxEngine.Oracle

                If _bColumnCast Then

                    If String.IsNullOrEmpty(_strSQLDateFormat) Then

                        Return StringTable.cmj(46138) & p_dteDate.ToString(StringTable.cmj(46136)) & StringTable.cmj(46138)

                    Else

                        Return StringTable.cmj(46138) & p_dteDate.ToString(_strSQLDateFormat) & StringTable.cmj(46138)

                    End If

                Else

                    Return StringTable.cmj(46089) & p_dteDate.ToString(StringTable.cmj(46102)) & StringTable.cmj(46573)

                End If

            Case Else

                Return StringTable.cmj(46566) & p_dteDate.ToString(StringTable.cmj(46564)) & StringTable.cmj(46566)

        End Select

    End Function


    ''' <summary>
    ''' Same engine split as FormatSqlDate, but with date-and-time formats, so the time of day
    ''' reaches the filter.
    ''' </summary>
    Private Function FormatSqlDateTime(ByVal p_dteDate As Date) As String

        Select Case _eEngine

            Case eFilterTextBoxEngine.Oracle

                If _bColumnCast Then

                    If String.IsNullOrEmpty(_strSQLDateFormat) Then

                        Return StringTable.cmj(46585) & p_dteDate.ToString(StringTable.cmj(46583)) & StringTable.cmj(46585)

                    Else

                        Return StringTable.cmj(46585) & p_dteDate.ToString(_strSQLDateFormat) & StringTable.cmj(46585)

                    End If

                Else

                    Return StringTable.cmj(46555) & p_dteDate.ToString(StringTable.cmj(46504)) & StringTable.cmj(46470)

                End If

            Case Else

                Return StringTable.cmj(46495) & p_dteDate.ToString(StringTable.cmj(46493)) & StringTable.cmj(46495)

        End Select

    End Function


    ''' <summary>
    ''' Rewrites short digit groups around a table separator inside date text, then deletes one
    ''' table string everywhere. Only positions with two digits after the separator are rewritten.
    ''' </summary>
    Private Function NormalizeDateExpression(ByVal p_strExpression As String) As String

        Dim strResult As String
        Dim lintIndex As Integer
        Dim lintMaxIndex As Integer
        Dim lintLength As Integer

        strResult = p_strExpression

        lintIndex = p_strExpression.IndexOf(StringTable.cmj(46433))
        ' Keeping the index below Length - 2 guarantees that index + 2 is inside the string, so
        ' the digit tests after the match never read past the end. It is recomputed because each
        ' rewrite changes the length.
        lintMaxIndex = strResult.Length - 2

        Do While lintIndex > -1 AndAlso lintIndex < lintMaxIndex

            lintLength = strResult.Length

            ' The patterns look up to three characters before the match, so a match closer to the
            ' start than that is skipped.
            If lintIndex > 2 Then

                ' Pattern "N", two digits, separator, two digits: only the separator itself is
                ' replaced.
                If strResult.Chars(lintIndex - 3) = "N"c Then

                    If Char.IsDigit(strResult, lintIndex - 2) And _
                        Char.IsDigit(strResult, lintIndex - 1) And _
                        Char.IsDigit(strResult, lintIndex + 1) And _
                        Char.IsDigit(strResult, lintIndex + 2) Then

                        strResult = strResult.Substring(0, lintIndex) & StringTable.cmj(46463) & strResult.Substring(lintIndex + 1)

                    End If

                ElseIf Char.IsWhiteSpace(strResult, lintIndex - 3) Then

                    If Char.IsDigit(strResult, lintIndex - 2) And _
                        Char.IsDigit(strResult, lintIndex - 1) And _
                        Char.IsDigit(strResult, lintIndex + 1) And _
                        Char.IsDigit(strResult, lintIndex + 2) Then

                        strResult = strResult.Substring(0, lintIndex - 3) & StringTable.cmj(46461) & strResult.Substring(lintIndex - 2, 2) & StringTable.cmj(46459) & strResult.Substring(lintIndex + 1)

                    End If

                ElseIf Char.IsWhiteSpace(strResult, lintIndex - 2) Then

                    If Char.IsDigit(strResult, lintIndex - 1) And _
                        Char.IsDigit(strResult, lintIndex + 1) And _
                        Char.IsDigit(strResult, lintIndex + 2) Then

                        strResult = strResult.Substring(0, lintIndex - 2) & StringTable.cmj(46457) & strResult.Substring(lintIndex - 1, 1) & StringTable.cmj(46459) & strResult.Substring(lintIndex + 1)

                    End If

                End If

            End If

            ' The next search starts after the current match, shifted by how much this pass grew
            ' the string, so inserted text is not searched again. For example, a match at 5 with 3
            ' characters added resumes at 9.
            lintIndex = strResult.IndexOf(StringTable.cmj(46433), lintIndex + 1 + strResult.Length - lintLength)
            lintMaxIndex = strResult.Length - 2

        Loop

        Return strResult.Replace(StringTable.cmj(46454), "")

    End Function

    ''' <summary>
    ''' Turns one range operand of a date column into SQL. Depending on the value, it yields the
    ''' minimum date, a literal date, or a period comparison that may also rewrite the column and
    ''' operator. It returns False to fail the range.
    ''' </summary>
    Private Function ParseDateOperand(ByRef c_p_strColumn As String, ByRef c_p_strOperator As String, ByRef c_p_strValue As String) As Boolean

        Dim bResult As Boolean
        Dim lchrFirst As Char

        ' A value shorter than two characters, or equal to the table string, becomes the minimum
        ' date in date-and-time form. Empty slots therefore always succeed here.
        If c_p_strValue.Length < 2 OrElse c_p_strValue = StringTable.cmj(46452) Then

            c_p_strValue = FormatSqlDateTime(_dteMinDate)
            Return True

        End If

        ' ToUpper is needed because BuildFilter lowercased the entry, while the period letters are
        ' compared in uppercase.
        lchrFirst = c_p_strValue.ToUpper.Chars(0)

        ' Only SQLServer reads period letters; every other engine parses each operand as a literal
        ' date.
        If _eEngine <> eFilterTextBoxEngine.SQLServer Then

            bResult = ParseDateLiteral(c_p_strOperator, c_p_strValue)

        ElseIf Char.IsDigit(lchrFirst) Then

            ' A digit-first value is a literal until some operand has set a period letter. After
            ' that, values of up to four characters are period numbers for ApplyPeriod, and longer
            ' ones are still literals.
            If _chrLastSeparatorInTimeSpan = Nothing Then

                bResult = ParseDateLiteral(c_p_strOperator, c_p_strValue)

            ElseIf c_p_strValue.Length < 5 Then

                bResult = ApplyPeriod(c_p_strColumn, c_p_strOperator, c_p_strValue)

            Else

                bResult = ParseDateLiteral(c_p_strOperator, c_p_strValue)

            End If

        Else

            ' The first letter seen fixes the period for this range. A later operand with another
            ' letter returns False, and the letter is cut off before ApplyPeriod.
            If _chrLastSeparatorInTimeSpan = Nothing Then

                _chrLastSeparatorInTimeSpan = lchrFirst

            ElseIf _chrLastSeparatorInTimeSpan <> lchrFirst Then

                Return False

            End If

            c_p_strValue = c_p_strValue.Substring(1)

            bResult = ApplyPeriod(c_p_strColumn, c_p_strOperator, c_p_strValue)

        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Applies the current period letter. It wraps the column in table strings and, for Q or T,
    ''' maps the number n to the block 3n-2 through 3n. Any other letter returns False.
    ''' </summary>
    Private Function ApplyPeriod(ByRef c_p_strColumn As String, ByRef c_p_strOperator As String, ByRef c_p_strValue As String) As Boolean

        Dim lintFirstMonth, lintLastMonth As Integer
        Dim lstrOperator As String

        Select Case _chrLastSeparatorInTimeSpan

            Case "A"c, "Y"c

                c_p_strColumn = StringTable.cmj(46450) & c_p_strColumn & StringTable.cmj(46412)

            Case "M"c

                c_p_strColumn = StringTable.cmj(46410) & c_p_strColumn & StringTable.cmj(46412)

            Case "Q"c, "T"c

                c_p_strColumn = StringTable.cmj(46410) & c_p_strColumn & StringTable.cmj(46412)

                ' For example, n = 3 gives first 7 and last 9, and n = 1 gives 1 and 3.
                lintFirstMonth = CInt((Val(c_p_strValue) - 1) * 3 + 1)
                lintLastMonth = CInt(Val(c_p_strValue) * 3)

                lstrOperator = c_p_strOperator

                ' Comparison operators keep their text and take the first or last value of the
                ' block. The remaining cases replace the operator and list first, first + 1 and
                ' last, so n = 3 lists 7, 8 and 9.
                Select Case lstrOperator

                    Case StringTable.cmj(46403)

                        c_p_strValue = CStr(lintLastMonth)

                    Case StringTable.cmj(46401)

                        c_p_strValue = CStr(lintFirstMonth)

                    Case StringTable.cmj(46430)

                        c_p_strValue = CStr(lintFirstMonth)

                    Case StringTable.cmj(46428)

                        c_p_strValue = CStr(lintLastMonth)

                    Case StringTable.cmj(46425)

                        c_p_strOperator = StringTable.cmj(46422)
                        c_p_strValue = StringTable.cmj(46381) & CStr(lintFirstMonth) & StringTable.cmj(46379) & CStr(lintFirstMonth + 1) & StringTable.cmj(46379) & CStr(lintLastMonth) & StringTable.cmj(46412)

                    Case Else

                        c_p_strOperator = StringTable.cmj(46377)
                        c_p_strValue = StringTable.cmj(46381) & CStr(lintFirstMonth) & StringTable.cmj(46379) & CStr(lintFirstMonth + 1) & StringTable.cmj(46379) & CStr(lintLastMonth) & StringTable.cmj(46412)

                End Select

            Case Else

                Return False

        End Select

        Return True

    End Function

    ''' <summary>
    ''' Parses a literal date operand and formats it with FormatSqlDate when the time is midnight,
    ''' or FormatSqlDateTime otherwise. It returns False when IsDate rejects the cleaned text.
    ''' </summary>
    Private Function ParseDateLiteral(ByRef c_p_strOperator As String, ByRef c_p_strValue As String) As Boolean

        Dim bResult As Boolean
        Dim ldteValue As Date
        Dim blOr As Boolean = False

        ' For two specific operators, a value without the table substring has its operator swapped
        ' and is flagged, so that the parsed date is moved one day later below.
        If c_p_strOperator = StringTable.cmj(46372) AndAlso c_p_strValue.IndexOf(StringTable.cmj(46370)) = -1 Then

            blOr = True
            c_p_strOperator = StringTable.cmj(46368)

        End If

        If c_p_strOperator = StringTable.cmj(46397) AndAlso c_p_strValue.IndexOf(StringTable.cmj(46370)) = -1 Then

            blOr = True
            c_p_strOperator = StringTable.cmj(46394)

        End If

        ' Three table replacements normalize the value before IsDate, which parses it with the
        ' current culture.
        c_p_strValue = c_p_strValue.Replace(StringTable.cmj(46370), StringTable.cmj(46392)).Replace(StringTable.cmj(46390), StringTable.cmj(46388)).Replace(StringTable.cmj(46386), StringTable.cmj(46388))

        If IsDate(c_p_strValue) Then

            ldteValue = CDate(c_p_strValue)

            If blOr Then

                ' A date-only value parses to midnight, so adding a day gives the next midnight,
                ' and the check below still picks the date-only format.
                ldteValue = ldteValue.AddDays(1)

            End If

            If ldteValue.Date = ldteValue Then

                c_p_strValue = FormatSqlDate(ldteValue)

            Else

                c_p_strValue = FormatSqlDateTime(ldteValue)

            End If

            bResult = True

        Else

            bResult = False

        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Wraps the column expression so that a string column compares as the chosen numeric type.
    ''' Only Integer, Decimal and Pourcent are wrapped, and only for the DataSet and SQLServer
    ''' engines; every other case returns the expression unchanged.
    ''' </summary>
    Private Function CastColumn(ByVal p_strExpression As String) As String

        Dim strValue As String

        Select Case _eEngine

            Case eFilterTextBoxEngine.DataSet

                Select Case _eColumnType

                    Case eFilterTextBoxColumnType.Integer

                        strValue = StringTable.cmj(46826) & p_strExpression & StringTable.cmj(46817)

                    Case eFilterTextBoxColumnType.Decimal, _
                        eFilterTextBoxColumnType.Pourcent

                        strValue = StringTable.cmj(46826) & p_strExpression & StringTable.cmj(46832)

                    Case Else

                        strValue = p_strExpression

                End Select

            Case eFilterTextBoxEngine.SQLServer

                Select Case _eColumnType

                    Case eFilterTextBoxColumnType.Integer

                        strValue = StringTable.cmj(46384) & p_strExpression & StringTable.cmj(46346)

                    Case eFilterTextBoxColumnType.Decimal, _
                        eFilterTextBoxColumnType.Pourcent

                        strValue = StringTable.cmj(46384) & p_strExpression & StringTable.cmj(46365)

                    Case eFilterTextBoxColumnType.Date, _
                         eFilterTextBoxColumnType.MinTimeSpan
                        strValue = p_strExpression

                    Case Else

                        strValue = p_strExpression

                End Select

            Case Else

                strValue = p_strExpression

        End Select

        Return strValue

    End Function


    ''' <summary>
    ''' Reads days, hours and minutes with the table regex and replaces the value with the total in
    ''' minutes. For example, 1, 2 and 5 give 1440 + 120 + 5 = 1565.
    ''' </summary>
    Private Function ConvertTimeSpan(ByRef c_p_strExpression As String) As Boolean

        Dim lrgxTimeSpan As New Regex(StringTable.cmj(46813), RegexOptions.IgnoreCase)
        Dim lmch As Match = lrgxTimeSpan.Match(c_p_strExpression)

        ' An unmatched group has an empty value and Val of that is 0, so an empty or unrecognised
        ' value becomes "0". The function always returns True.
        Dim lintDays As Integer = CInt(Val(lmch.Groups(StringTable.cmj(46725)).Value))
        Dim lintHours As Integer = CInt(Val(lmch.Groups(StringTable.cmj(46721)).Value))
        Dim lintMinutes As Integer = CInt(Val(lmch.Groups(StringTable.cmj(46748)).Value))

        c_p_strExpression = CStr(lintDays * 1440 + lintHours * 60 + lintMinutes)
        Return True

    End Function

    ''' <summary>
    ''' Builds the same expression against each column of the ";"-separated list, joins the results
    ''' with a table string and wraps the whole.
    ''' </summary>
    Private Function BuildMultiColumnFilter(ByVal p_strExpression As String) As String

        Dim strColumnNames() As String = _strColumnName.Split(";"c)

        Dim strReturn As String

        strReturn = BuildColumnFilter(p_strExpression, strColumnNames(0))

        ' Only the first column's result is compared with the failure string before the other
        ' columns are appended.
        If strReturn <> StringTable.cmj(46742) Then

            For intIndex As Integer = 1 To strColumnNames.Length - 1

                strReturn = strReturn & StringTable.cmj(46740) & BuildColumnFilter(p_strExpression, strColumnNames(intIndex))

            Next

            strReturn = StringTable.cmj(46703) & strReturn & StringTable.cmj(46701)

        End If

        Return strReturn

    End Function

    ''' <summary>
    ''' Fonctionnalité de pré-traitement du filtre
    ''' </summary>
    ''' <param name="c_p_strExpression"></param>
    ''' <param name="c_p_strColumn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildColumnFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strColumn As String
        Dim strResult As String

        ' A relation replaces both the alias and the given column, so every column of a
        ' multi-column list then yields the same column expression.
        If _bHasRelation Then

            strColumn = StringTable.cmj(46697) & _strRelation & StringTable.cmj(46688) & _strColumnRelation

        ElseIf String.IsNullOrEmpty(_strTableAlias) Then

            strColumn = c_p_strColumn

        Else

            strColumn = _strTableAlias & StringTable.cmj(46699) & c_p_strColumn

        End If

        ' The cast is applied after the alias or relation prefix, so the qualified name is wrapped
        ' as a whole.
        If _bColumnCast Then

            strColumn = CastColumn(strColumn)

        End If

        If _bIsSpaceSeparator Then

            strResult = BuildSpaceSeparatedFilter(c_p_strExpression, strColumn)

        Else

            strResult = BuildStandardFilter(c_p_strExpression, strColumn)

        End If

        Return strResult

    End Function

    Private Function BuildStandardFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String

        ' The table string is replaced everywhere only when it does not open the expression; when
        ' it does, every occurrence is left as typed.
        If c_p_strExpression.Contains(StringTable.cmj(46717)) Then

            If c_p_strExpression.StartsWith(StringTable.cmj(46717)) = False Then

                c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(46717), StringTable.cmj(46714))

            End If

        End If

        ' List detection ignores occurrences of one table string, so only the remaining list
        ' markers send the expression to BuildListFilter.
        If c_p_strExpression.Replace(StringTable.cmj(46710), "").IndexOf(StringTable.cmj(46707)) > -1 Then

            strResult = BuildListFilter(c_p_strExpression, c_p_strColumn)

        Else

            strResult = BuildComparisonFilter(c_p_strExpression, c_p_strColumn)

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Filter of one criterion, by the column type: yes/no for booleans, a pattern for texts,
    ''' comparisons and ranges for numbers, dates and durations.
    ''' </summary>
    Private Function BuildComparisonFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Select Case _eColumnType

            Case eFilterTextBoxColumnType.Boolean

                Return BuildBooleanFilter(c_p_strExpression, c_p_strColumn)

            Case eFilterTextBoxColumnType.String, _
                eFilterTextBoxColumnType.Text

                Return BuildLikeFilter(c_p_strExpression, c_p_strColumn)

            Case eFilterTextBoxColumnType.Date, _
                eFilterTextBoxColumnType.DateTime

                ' Date text is normalized before range parsing, the same way BuildListFilter does
                ' for date lists.
                Return BuildRangeFilter(NormalizeDateExpression(c_p_strExpression), c_p_strColumn)

            Case Else

                Return BuildRangeFilter(c_p_strExpression, c_p_strColumn)

        End Select

    End Function

    ''' <summary>
    ''' With a space separator, each word of the entry is a criterion of its own; all must hold.
    ''' </summary>
    Private Function BuildSpaceSeparatedFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim astrFilters As New List(Of String)
        Dim strFilter As String

        ' RemoveEmptyEntries keeps repeated spaces from producing empty criteria. BuildFilter
        ' never passes blank text, so at least one word exists.
        For Each strWord As String In c_p_strExpression.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

            strFilter = BuildStandardFilter(strWord, c_p_strColumn)

            ' The first failing word fails the whole entry. It is tested against the same failure
            ' string BuildFilter checks.
            If strFilter = StringTable.cmj(46173) Then
                Return strFilter
            End If

            astrFilters.Add(strFilter)

        Next

        ' A single word is returned without the surrounding parentheses.
        If astrFilters.Count = 1 Then
            Return astrFilters(0)
        End If

        Return "(" & String.Join(" AND ", astrFilters.ToArray) & ")"

    End Function

    ''' <summary>
    ''' Parses a comparison or range for numbers, dates and durations with a small state machine.
    ''' Each character either opens an operator slot or extends the value of the open slot. Valid
    ''' slots are then assembled as column, operator and value, or the failure string is returned.
    ''' </summary>
    Private Function BuildRangeFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String = ""
        Dim strColumn2 As String = ""
        Dim strColumn1 As String = ""
        Dim strColumn3 As String = ""
        Dim strOperator2 As String = ""
        Dim strOperator1 As String = ""
        Dim strOperator3 As String = ""
        Dim strValue2 As String = ""
        Dim strValue1 As String = ""
        Dim strValue3 As String = ""
        ' Join used between the slot 2 and slot 1 comparisons. The single-date case below can
        ' replace it.
        Dim strJoin As String = StringTable.cmj(46655)
        Dim chrCurrentChar As Char
        Dim bIsValid As Boolean = True
        Dim bSeparatorPassed As Boolean = False
        ' 0 means nothing read yet. Slots 1 and 2 are the two bounds of a range, and slot 3 is a
        ' single comparison.
        Dim intStatus As Short = 0

        ' Clears the period letter so that each range starts without one.
        _chrLastSeparatorInTimeSpan = Nothing

        ' Outside duration types, the two table strings are rewritten into an operator prefix plus
        ' operators, turning that form into two bounds for the state machine.
        If _eColumnType <> eFilterTextBoxColumnType.MinTimeSpan AndAlso _
            _eColumnType <> eFilterTextBoxColumnType.IntTimeSpan Then

            If c_p_strExpression.IndexOf(StringTable.cmj(46649)) > -1 Then
                c_p_strExpression = StringTable.cmj(46646) & c_p_strExpression.Replace(StringTable.cmj(46649), StringTable.cmj(46644))
            End If

            If c_p_strExpression.IndexOf(StringTable.cmj(46642)) > -1 Then
                c_p_strExpression = StringTable.cmj(46640) & c_p_strExpression.Replace(StringTable.cmj(46642), StringTable.cmj(46605))
            End If

        End If

        ' A bare operator gets an operand: the minimum date for date columns, with the column
        ' wrapped around a minimum-date fallback, and 0 for other types.
        If c_p_strExpression = StringTable.cmj(46602) OrElse c_p_strExpression = StringTable.cmj(46600) Then

            If _eColumnType = eFilterTextBoxColumnType.Date OrElse _
                _eColumnType = eFilterTextBoxColumnType.DateTime Then

                c_p_strColumn = StringTable.cmj(46597) & c_p_strColumn & StringTable.cmj(46621) & FormatSqlDate(_dteMinDate) & StringTable.cmj(46619)

                c_p_strExpression &= FormatSqlDate(_dteMinDate)

            Else

                c_p_strExpression &= 0

            End If

        End If

        ' Each slot gets its own copy because ParseDateOperand and ApplyPeriod may rewrite the
        ' column separately for each slot.
        strColumn2 = c_p_strColumn
        strColumn1 = c_p_strColumn
        strColumn3 = c_p_strColumn

        For lintIndex As Integer = 0 To c_p_strExpression.Length - 1

            chrCurrentChar = c_p_strExpression.Chars(lintIndex)

            ' A digit extends the open slot's value. At the start it opens slot 3 with the default
            ' operator, so a plain "5" becomes column, operator and 5.
            If Char.IsDigit(chrCurrentChar) Then

                Select Case intStatus
                    Case 1
                        strValue1 &= chrCurrentChar
                    Case 2
                        strValue2 &= chrCurrentChar
                    Case 3
                        strValue3 &= chrCurrentChar
                    Case Else
                        intStatus = 3
                        strOperator3 = StringTable.cmj(46602)
                        strValue3 = chrCurrentChar
                End Select

                Continue For

            End If

            ' The decimal separator is accepted only on Decimal and Pourcent columns, once per
            ' value and only after a digit or at its start. An empty value first receives a table
            ' string.
            If chrCurrentChar = StringTable.cmj(46617) Then

                If _eColumnType = eFilterTextBoxColumnType.Decimal OrElse _
                    _eColumnType = eFilterTextBoxColumnType.Pourcent Then

                    If Not bSeparatorPassed Then

                        Select Case intStatus

                            Case 1

                                If strValue1.Length = 0 Then
                                    strValue1 = StringTable.cmj(46615)
                                ElseIf Char.IsDigit(strValue1.Chars(strValue1.Length - 1)) Then
                                    strValue1 &= StringTable.cmj(46617)
                                Else
                                    bIsValid = False
                                    Exit For
                                End If

                            Case 2

                                If strValue2.Length = 0 Then
                                    strValue2 = StringTable.cmj(46615)
                                ElseIf Char.IsDigit(strValue2.Chars(strValue2.Length - 1)) Then
                                    strValue2 &= StringTable.cmj(46617)
                                Else
                                    bIsValid = False
                                    Exit For
                                End If

                            Case 3

                                If strValue3.Length = 0 Then
                                    strValue3 = StringTable.cmj(46615)
                                ElseIf Char.IsDigit(strValue3.Chars(strValue3.Length - 1)) Then
                                    strValue3 &= StringTable.cmj(46617)
                                Else
                                    bIsValid = False
                                    Exit For
                                End If

                            Case Else

                                intStatus = 3
                                strOperator3 = StringTable.cmj(46602)
                                strValue3 = StringTable.cmj(46615)

                        End Select

                        ' bSeparatorPassed is reset only when an operator character opens the next
                        ' slot, so a second separator in the same value fails the range.
                        bSeparatorPassed = True
                        Continue For

                    End If

                End If

                bIsValid = False
                Exit For

            End If

            ' This character is allowed only as the first character of a value on Decimal and
            ' Integer columns. Date and duration columns take it as part of the value, and any
            ' other type fails.
            If chrCurrentChar = StringTable.cmj(46612) Then

                If _eColumnType = eFilterTextBoxColumnType.Decimal Or _
                    _eColumnType = eFilterTextBoxColumnType.Integer Then

                    Select Case intStatus

                        Case 1

                            If strValue1.Length = 0 Then
                                strValue1 = chrCurrentChar
                            Else
                                bIsValid = False
                                Exit For
                            End If

                        Case 2

                            If strValue2.Length = 0 Then
                                strValue2 = chrCurrentChar
                            Else
                                bIsValid = False
                                Exit For
                            End If

                        Case 3

                            If strValue3.Length = 0 Then
                                strValue3 = chrCurrentChar
                            Else
                                bIsValid = False
                                Exit For
                            End If

                        Case Else

                            intStatus = 3
                            strOperator3 = StringTable.cmj(46602)
                            strValue3 = chrCurrentChar

                    End Select

                    Continue For

                End If

                If _eColumnType = eFilterTextBoxColumnType.Date OrElse _
                    _eColumnType = eFilterTextBoxColumnType.DateTime OrElse _
                    _eColumnType = eFilterTextBoxColumnType.MinTimeSpan OrElse _
                    _eColumnType = eFilterTextBoxColumnType.IntTimeSpan Then

                    Select Case intStatus
                        Case 1
                            strValue1 &= chrCurrentChar
                        Case 2
                            strValue2 &= chrCurrentChar
                        Case 3
                            strValue3 &= chrCurrentChar
                        Case Else
                            intStatus = 3
                            strOperator3 = StringTable.cmj(46602)
                            strValue3 = chrCurrentChar
                    End Select

                    Continue For

                End If

                bIsValid = False
                Exit For

            End If

            ' This character opens slot 1. From slot 2 it is accepted once, after slot 2 has a
            ' value. For example, B 7 A 3 fills slot 2 with 7, then slot 1 with 3, and assembles
            ' column B 7, join, column A 3.
            If chrCurrentChar = StringTable.cmj(46644) Then

                Select Case intStatus

                    Case 1, 3

                        bIsValid = False
                        Exit For

                    Case 2

                        If strOperator1.Length > 0 Or strValue2.Length = 0 Then
                            bIsValid = False
                            Exit For
                        End If

                        intStatus = 1
                        strOperator1 = StringTable.cmj(46644)

                    Case Else

                        intStatus = 1
                        strOperator1 = StringTable.cmj(46644)

                End Select

                bSeparatorPassed = False

            ElseIf chrCurrentChar = StringTable.cmj(46646) Then

                Select Case intStatus

                    Case 1

                        If strOperator2.Length > 0 Then
                            bIsValid = False
                            Exit For
                        End If

                        If strValue1.Length = 0 Then

                            intStatus = 3
                            strOperator3 = StringTable.cmj(46600)
                            strOperator1 = ""

                        Else

                            intStatus = 2
                            strOperator2 = StringTable.cmj(46646)

                        End If

                    Case 2, 3

                        bIsValid = False
                        Exit For

                    Case Else

                        intStatus = 2
                        strOperator2 = StringTable.cmj(46646)

                End Select

                bSeparatorPassed = False

            ElseIf chrCurrentChar = StringTable.cmj(46602) Then

                Select Case intStatus

                    Case 1

                        If strOperator1 = StringTable.cmj(46644) And strValue1.Length = 0 Then
                            strOperator1 &= StringTable.cmj(46602)
                        Else
                            bIsValid = False
                            Exit For
                        End If

                    Case 2

                        If strOperator2 = StringTable.cmj(46646) And strValue2.Length = 0 Then
                            strOperator2 &= StringTable.cmj(46602)
                        Else
                            bIsValid = False
                            Exit For
                        End If

                    Case 3

                        bIsValid = False
                        Exit For

                    Case Else

                        intStatus = 3
                        strOperator3 = StringTable.cmj(46602)

                End Select

                bSeparatorPassed = False

            Else

                ' Any other character is part of the value only for date and duration types, for
                ' example period letters and date separators. For all other types it fails the
                ' range.
                If _eColumnType = eFilterTextBoxColumnType.Date OrElse _
                    _eColumnType = eFilterTextBoxColumnType.DateTime OrElse _
                    _eColumnType = eFilterTextBoxColumnType.MinTimeSpan OrElse _
                    _eColumnType = eFilterTextBoxColumnType.IntTimeSpan Then

                    Select Case intStatus
                        Case 1
                            strValue1 &= chrCurrentChar
                        Case 2
                            strValue2 &= chrCurrentChar
                        Case 3
                            strValue3 &= chrCurrentChar
                        Case Else
                            intStatus = 3
                            strOperator3 = StringTable.cmj(46602)
                            strValue3 = chrCurrentChar
                    End Select

                    Continue For

                End If

                bIsValid = False
                Exit For

            End If

        Next

        Select Case _eColumnType

            Case eFilterTextBoxColumnType.Date, eFilterTextBoxColumnType.DateTime

                ' A digit-first single date becomes two bounds on the same value. The bare
                ' combined operator uses its own join; any other operator uses the two table
                ' operators. A letter-first value goes to period parsing instead.
                If strOperator3.Length > 0 Then

                    If strValue3.Length = 0 Then

                        bIsValid = False

                    ElseIf Char.IsDigit(strValue3.Chars(0)) Then

                        If strOperator3 = StringTable.cmj(46600) Then

                            strJoin = StringTable.cmj(46610)
                            strOperator1 = StringTable.cmj(46644)
                            strValue1 = strValue3
                            strOperator2 = StringTable.cmj(46646)
                            strValue2 = strValue3

                        Else

                            strOperator1 = StringTable.cmj(46605)
                            strValue1 = strValue3
                            strOperator2 = StringTable.cmj(46640)
                            strValue2 = strValue3

                        End If

                        strOperator3 = ""
                        strValue3 = ""

                    Else

                        bIsValid = ParseDateOperand(strColumn3, strOperator3, strValue3)

                    End If

                End If

                ' Slot 2 is parsed before slot 1, so a period letter on the slot 2 value decides
                ' how a short number in slot 1 is read.
                If bIsValid Then

                    bIsValid = ParseDateOperand(strColumn2, strOperator2, strValue2)

                End If

                If bIsValid Then

                    bIsValid = ParseDateOperand(strColumn1, strOperator1, strValue1)

                End If

            ' Each duration value, including empty slots, is converted to total minutes. Empty
            ' slots become "0".
            Case eFilterTextBoxColumnType.MinTimeSpan, eFilterTextBoxColumnType.IntTimeSpan

                ConvertTimeSpan(strValue1)
                ConvertTimeSpan(strValue2)
                ConvertTimeSpan(strValue3)

            ' For the remaining types, any operator left without a value fails the range.
            Case Else

                If String.IsNullOrEmpty(strOperator3) = False AndAlso String.IsNullOrEmpty(strValue3) Then

                    bIsValid = False

                End If

                If String.IsNullOrEmpty(strOperator1) = False AndAlso String.IsNullOrEmpty(strValue1) Then

                    bIsValid = False

                End If

                If String.IsNullOrEmpty(strOperator2) = False AndAlso String.IsNullOrEmpty(strValue2) Then

                    bIsValid = False

                End If

        End Select

        ' Slot 3 wins when present. Otherwise slot 2 is used, joined to slot 1 when that also has
        ' an operator, and slot 1 alone is the last case.
        If bIsValid Then

            If strOperator3.Length > 0 Then

                strResult = strColumn3 & strOperator3 & strValue3

            ElseIf strOperator2.Length > 0 Then

                strResult = strColumn2 & strOperator2 & strValue2

                If strOperator1.Length > 0 Then

                    strResult = strResult & strJoin & strColumn1 & strOperator1 & strValue1

                End If

            Else

                strResult = strColumn1 & strOperator1 & strValue1

            End If

        Else

            strResult = StringTable.cmj(47085)

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Builds the text predicate: an explicit comparison, a between form, an empty test, a wildcard
    ''' pattern, or a pattern chosen by DefaultOperator. It returns its failure string for forms the
    ''' column type does not allow.
    ''' </summary>
    Private Function BuildLikeFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String = StringTable.cmj(47083)
        Dim strNotPrefix As String
        Dim strOperator As String
        Dim intJokers As Integer
        Dim eOperator As eFilterTextBoxOperator

        strNotPrefix = ""
        strOperator = StringTable.cmj(47081)
        intJokers = 0

        ' One table string is parked as a placeholder while two rewrites run. It is turned into
        ' the second rewrite's string only afterwards, so it is not rewritten itself.
        c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(47079), StringTable.cmj(47076))

        If c_p_strExpression.IndexOf(StringTable.cmj(47101)) > -1 Then

            c_p_strExpression = StringTable.cmj(47098) & c_p_strExpression.Replace(StringTable.cmj(47101), StringTable.cmj(47096))

        End If

        If c_p_strExpression.IndexOf(StringTable.cmj(47094)) > -1 Then

            c_p_strExpression = StringTable.cmj(47092) & c_p_strExpression.Replace(StringTable.cmj(47094), StringTable.cmj(47089))

        End If

        c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(47076), StringTable.cmj(47094))

        ' Wildcards are counted after the rewrites but before the negation prefix and quotes are
        ' removed.
        intJokers = CountJokers(c_p_strExpression)

        If c_p_strExpression = StringTable.cmj(47054) Then

            strNotPrefix = StringTable.cmj(47051)
            strOperator = StringTable.cmj(47054)
            c_p_strExpression = ""

        ElseIf c_p_strExpression.StartsWith(StringTable.cmj(47054)) Then

            strNotPrefix = StringTable.cmj(47051)
            strOperator = StringTable.cmj(47054)
            c_p_strExpression = c_p_strExpression.Substring(2)

        End If

        ' Trailing spaces, then single and double quotes at both ends, are removed before the
        ' value is embedded.
        c_p_strExpression = c_p_strExpression.TrimEnd.Trim("'"c, """"c)
        c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(47045), StringTable.cmj(47043))

        ' An explicit leading operator is honoured only on String columns; Text columns fail here.
        If c_p_strExpression.StartsWith(StringTable.cmj(47081)) Then

            If _eColumnType = eFilterTextBoxColumnType.String Then

                strResult = c_p_strColumn & strOperator & StringTable.cmj(47045) & c_p_strExpression.Substring(1) & StringTable.cmj(47045)

            Else

                strResult = StringTable.cmj(47083)

            End If

        ElseIf c_p_strExpression.StartsWith(StringTable.cmj(47098)) OrElse c_p_strExpression.StartsWith(StringTable.cmj(47096)) Then

            If _eColumnType = eFilterTextBoxColumnType.String Then

                strResult = BuildBetweenLikeFilter(c_p_strExpression, c_p_strColumn)

            Else

                strResult = StringTable.cmj(47083)

            End If

        ElseIf c_p_strExpression = _strWildcard Then

            If _eEngine = eFilterTextBoxEngine.SQLServer Then

                strResult = StringTable.cmj(47040) & c_p_strColumn & StringTable.cmj(47061)

            Else

                strResult = StringTable.cmj(47056) & c_p_strColumn & StringTable.cmj(47061)

            End If

        ElseIf intJokers > 2 Then

            strResult = StringTable.cmj(47083)

        ElseIf intJokers > 0 Then

            strResult = BuildJokerFilter(c_p_strExpression, intJokers, c_p_strColumn)

            If strResult <> StringTable.cmj(47083) Then

                strResult = strNotPrefix & strResult

            End If

        ElseIf _eColumnType <> eFilterTextBoxColumnType.String Then

            strResult = strNotPrefix & c_p_strColumn & StringTable.cmj(47014) & _strWildcard & c_p_strExpression & _strWildcard & StringTable.cmj(47045)

        ElseIf String.IsNullOrWhiteSpace(c_p_strExpression) Then

            strResult = c_p_strColumn & strOperator & StringTable.cmj(47045) & c_p_strExpression & StringTable.cmj(47045)

        Else

            eOperator = _eDefaultOperator

            Select Case eOperator

                Case eFilterTextBoxOperator.Equal

                    strResult = c_p_strColumn & strOperator & StringTable.cmj(47045) & c_p_strExpression & StringTable.cmj(47045)

                Case eFilterTextBoxOperator.StartsWith

                    strResult = strNotPrefix & c_p_strColumn & StringTable.cmj(47014) & c_p_strExpression & _strWildcard & StringTable.cmj(47045)

                ' A numeric value such as "12" gets two patterns combined in one predicate. A
                ' value such as "ab" falls back to contains.
                Case eFilterTextBoxOperator.StartsWithNumber_LikeString

                    If IsNumericValue(c_p_strExpression) Then

                        strResult = strNotPrefix & StringTable.cmj(47038) & c_p_strColumn & StringTable.cmj(47014) & c_p_strExpression & _strWildcard & StringTable.cmj(47035) & c_p_strColumn & StringTable.cmj(47014) & _strWildcard & StringTable.cmj(47029) & c_p_strExpression & _strWildcard & StringTable.cmj(47027)

                    Else

                        strResult = strNotPrefix & c_p_strColumn & StringTable.cmj(47014) & _strWildcard & c_p_strExpression & _strWildcard & StringTable.cmj(47045)

                    End If

                Case Else

                    strResult = strNotPrefix & c_p_strColumn & StringTable.cmj(47014) & _strWildcard & c_p_strExpression & _strWildcard & StringTable.cmj(47045)

            End Select

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Turns a leading comparison operator, an optional opposite operator and a second value into
    ''' one or two quoted comparisons. It returns the failure string when the shape does not fit.
    ''' </summary>
    Private Function BuildBetweenLikeFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String = StringTable.cmj(47024)
        Dim strOperator As String
        Dim strSeparator As String
        Dim intSeparatorIndex As Integer
        Dim strFrom As String
        Dim strTo As String

        ' Each of the four prefixes fixes the operator and the opposite operator expected as
        ' separator. The tests run in this order, so a prefix that begins with another must be
        ' tested first.
        If c_p_strExpression.StartsWith(StringTable.cmj(46990)) Then

            strOperator = StringTable.cmj(46990)
            strSeparator = StringTable.cmj(46987)

        ElseIf c_p_strExpression.StartsWith(StringTable.cmj(46985)) Then

            strOperator = StringTable.cmj(46985)
            strSeparator = StringTable.cmj(46987)

        ElseIf c_p_strExpression.StartsWith(StringTable.cmj(46983)) Then

            strOperator = StringTable.cmj(46983)
            strSeparator = StringTable.cmj(46985)

        ElseIf c_p_strExpression.StartsWith(StringTable.cmj(46987)) Then

            strOperator = StringTable.cmj(46987)
            strSeparator = StringTable.cmj(46985)

        Else

            Return StringTable.cmj(47024)

        End If

        If c_p_strExpression.Length = strOperator.Length Then

            Return StringTable.cmj(47024)

        End If

        ' Without the separator, a single quoted comparison with the rest of the text is returned.
        intSeparatorIndex = c_p_strExpression.IndexOf(strSeparator)

        If intSeparatorIndex = -1 Then

            strResult = c_p_strColumn & strOperator & StringTable.cmj(46980) & c_p_strExpression.Substring(strOperator.Length).TrimEnd & StringTable.cmj(46977)
            Return strResult

        End If

        If intSeparatorIndex < c_p_strExpression.Length - 1 Then

            ' When the separator is followed by one table character, that character becomes part
            ' of the separator. It is therefore skipped when cutting the second value and reused
            ' as its operator.
            If c_p_strExpression.Substring(intSeparatorIndex + 1, 1) = StringTable.cmj(47007) Then

                strSeparator &= StringTable.cmj(47007)

            End If

        End If

        ' The separator must come after the operator text and leave something after it. For
        ' example, with a one-character operator and separator at index 4 of 7, the first value is
        ' Substring(1, 3) and the second is Substring(5).
        If intSeparatorIndex <= strOperator.Length OrElse intSeparatorIndex >= c_p_strExpression.Length - strSeparator.Length Then

            Return StringTable.cmj(47024)

        End If

        strFrom = c_p_strExpression.Substring(strOperator.Length, intSeparatorIndex - strOperator.Length).TrimEnd
        strTo = c_p_strExpression.Substring(intSeparatorIndex + strSeparator.Length).TrimEnd

        ' Both values must be non-empty after trimming; the two comparisons are then joined by a
        ' table string.
        If strFrom.Length > 0 AndAlso strTo.Length > 0 Then

            strResult = c_p_strColumn & strOperator & StringTable.cmj(46980) & strFrom & StringTable.cmj(46977)
            strResult = strResult & StringTable.cmj(47005) & c_p_strColumn & strSeparator & StringTable.cmj(46980) & strTo & StringTable.cmj(46977)

        Else

            strResult = StringTable.cmj(47024)

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Maps a yes or no word, optionally negated, to SQL_True or SQL_False or to the engine's value
    ''' compared with the column. Any other word returns the failure string.
    ''' </summary>
    Private Function BuildBooleanFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String = ""
        Dim bNot As Boolean = False
        Dim bValue As Boolean
        Dim strValue As String

        ' The two-character negation prefix is removed and only flips the recognised value.
        If c_p_strExpression.StartsWith(StringTable.cmj(46999)) Then

            c_p_strExpression = c_p_strExpression.Substring(2).TrimStart
            bNot = True

        End If

        ' Words are compared in lowercase against nine true words and seven false words.
        strValue = c_p_strExpression.Trim.ToLower

        Select Case strValue

            Case StringTable.cmj(46996), StringTable.cmj(46974), StringTable.cmj(46972), _
                StringTable.cmj(46970), StringTable.cmj(46959), StringTable.cmj(46954), _
                StringTable.cmj(46950), StringTable.cmj(46946), StringTable.cmj(46944)

                bValue = True

            Case StringTable.cmj(46968), StringTable.cmj(46962), StringTable.cmj(46925), _
                StringTable.cmj(46921), StringTable.cmj(46918), StringTable.cmj(46916), _
                StringTable.cmj(46914)

                bValue = False

            Case Else

                Return StringTable.cmj(46912)

        End Select

        If bNot Then

            bValue = Not bValue

        End If

        If bValue Then

            If String.IsNullOrEmpty(_strTrueSQL) Then

                strResult = c_p_strColumn & StringTable.cmj(46942) & _strTrueValue

            Else

                strResult = _strTrueSQL

            End If

        Else

            If String.IsNullOrEmpty(_strFalseSQL) Then

                strResult = c_p_strColumn & StringTable.cmj(46942) & _strFalseValue

            Else

                strResult = _strFalseSQL

            End If

        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Routes a list by column type. Numbers have one table string removed and another replaced
    ''' before parsing, dates are normalized first, and other types such as Boolean and durations
    ''' fail.
    ''' </summary>
    Private Function BuildListFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String = ""

        Select Case _eColumnType

            Case eFilterTextBoxColumnType.String, _
                eFilterTextBoxColumnType.Text

                strResult = BuildStringListFilter(c_p_strExpression, c_p_strColumn)

            Case eFilterTextBoxColumnType.Integer, _
                eFilterTextBoxColumnType.Decimal, _
                eFilterTextBoxColumnType.Pourcent

                c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(46940), "").Replace(StringTable.cmj(46938), StringTable.cmj(46936))
                strResult = BuildNumberListFilter(c_p_strExpression, c_p_strColumn)

            Case eFilterTextBoxColumnType.Date, _
                eFilterTextBoxColumnType.DateTime

                c_p_strExpression = NormalizeDateExpression(c_p_strExpression)
                strResult = BuildDateListFilter(c_p_strExpression, c_p_strColumn)

            Case Else

                strResult = StringTable.cmj(46934)

        End Select

        Return strResult

    End Function

    ''' <summary>
    ''' Splits the list on ";" into positive values and negated values, each kept as plain values or
    ''' wildcard patterns. The positive groups are ORed, then each negated group is appended.
    ''' </summary>
    Private Function BuildStringListFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim lstrValues() As String
        Dim lstrValue As String = ""
        Dim lstrJokerFilter As String
        Dim lstrResult As String
        Dim lstrInList As String
        Dim lstrJokerList As String
        Dim lstrNotInList As String
        Dim lstrNotJokerList As String
        Dim bHasInList As Boolean
        Dim bHasJokers As Boolean
        Dim bHasNotInList As Boolean
        Dim bHasNotJokers As Boolean
        Dim bNot As Boolean
        Dim bNeedsParentheses As Boolean
        Dim lintJokers As Integer
        Dim lintUpperBound As Integer

        lstrJokerFilter = ""
        lstrResult = ""
        lstrInList = ""
        lstrJokerList = ""
        lstrNotInList = ""
        lstrNotJokerList = ""
        bHasInList = False
        bHasJokers = False
        bHasNotInList = False
        bHasNotJokers = False
        bNot = False
        bNeedsParentheses = False
        lintJokers = 0

        ' Two table strings become the wildcard. Another is parked as a placeholder so it survives
        ' the split on ";", and it is replaced per value afterwards.
        c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(46932), _strWildcard).Replace(StringTable.cmj(46930), _strWildcard)
        c_p_strExpression = c_p_strExpression.Replace(StringTable.cmj(46928), StringTable.cmj(46893)).Replace(StringTable.cmj(46886), StringTable.cmj(46884))

        lstrValues = c_p_strExpression.Split(";"c)
        lintUpperBound = lstrValues.GetUpperBound(0)

        For lintIndex As Integer = 0 To lintUpperBound

            lstrValue = lstrValues(lintIndex).Replace(StringTable.cmj(46893), StringTable.cmj(46881)).TrimEnd

            ' Empty items, such as from a trailing ";", are skipped.
            If lstrValue.Length <> 0 Then

                ' After the first negated value, bNot stays True, so that value and every later
                ' one go into the negated groups. For example, in "a;b;" + prefix + "c;d", the
                ' values c and d are both negated. A second prefix fails the list.
                If lstrValue.StartsWith(StringTable.cmj(46911)) Then

                    If bNot Then
                        Return StringTable.cmj(46908)
                    End If

                    bNot = True
                    lstrValue = lstrValue.Substring(2)

                End If

                lintJokers = CountJokers(lstrValue)

                If lintJokers > 2 Then
                    Return StringTable.cmj(46908)
                End If

                If bNot Then

                    If lintJokers > 0 Then

                        lstrJokerFilter = BuildJokerFilter(lstrValue, lintJokers, c_p_strColumn)

                        If lstrJokerFilter = StringTable.cmj(46908) Then
                            Return StringTable.cmj(46908)
                        End If

                        If Not bHasNotJokers Then
                            lstrNotJokerList = lstrJokerFilter
                            bHasNotJokers = True
                        Else
                            lstrNotJokerList = lstrNotJokerList & StringTable.cmj(46906) & lstrJokerFilter
                            ' Several patterns are ORed, so parentheses become necessary if a
                            ' negated part is appended later.
                            bNeedsParentheses = True
                        End If

                    ElseIf Not bHasNotInList Then

                        lstrNotInList = c_p_strColumn & StringTable.cmj(46901) & lstrValue
                        bHasNotInList = True

                    Else

                        lstrNotInList = lstrNotInList & StringTable.cmj(46858) & lstrValue

                    End If

                ElseIf lintJokers > 0 Then

                    lstrJokerFilter = BuildJokerFilter(lstrValue, lintJokers, c_p_strColumn)

                    If lstrJokerFilter = StringTable.cmj(46908) Then
                        Return StringTable.cmj(46908)
                    End If

                    If Not bHasJokers Then
                        lstrJokerList = lstrJokerFilter
                        bHasJokers = True
                    Else
                        lstrJokerList = lstrJokerList & StringTable.cmj(46906) & lstrJokerFilter
                        bNeedsParentheses = True
                    End If

                ElseIf Not bHasInList Then

                    lstrInList = c_p_strColumn & StringTable.cmj(46854) & lstrValue
                    bHasInList = True

                Else

                    lstrInList = lstrInList & StringTable.cmj(46858) & lstrValue

                End If

            End If

        Next

        ' Each value list is closed only after the loop, once it is known to exist.
        If bHasInList Then
            lstrInList &= StringTable.cmj(46879)
        End If

        If bHasNotInList Then
            lstrNotInList &= StringTable.cmj(46879)
        End If

        If bHasJokers AndAlso bHasInList Then

            lstrResult = lstrJokerList & StringTable.cmj(46906) & lstrInList
            bNeedsParentheses = True

        ElseIf bHasJokers Then

            lstrResult = lstrJokerList

        ElseIf bHasInList Then

            lstrResult = lstrInList

        End If

        ' The positive part is parenthesised only when it contains an OR and negated parts follow.
        If bNeedsParentheses Then

            If bHasNotJokers OrElse bHasNotInList Then

                lstrResult = StringTable.cmj(46876) & lstrResult & StringTable.cmj(46874)

            End If

        End If

        If bHasNotJokers Then

            If lstrResult.Length > 0 Then
                lstrResult &= StringTable.cmj(46872)
            End If

            lstrResult &= lstrNotJokerList

        End If

        If bHasNotInList Then

            If lstrResult.Length > 0 Then
                lstrResult &= StringTable.cmj(46872)
            End If

            lstrResult &= lstrNotInList

        End If

        Return lstrResult

    End Function

    ''' <summary>
    ''' Builds a list comparison from ";"-separated numbers, with an optional two-character negation
    ''' prefix. Any item that IsNumericValue rejects, including an empty one, fails the whole list.
    ''' </summary>
    Private Function BuildNumberListFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strResult As String = ""
        Dim strNot As String = ""
        Dim lstrValues() As String
        Dim lintUpperBound As Integer

        If c_p_strExpression.StartsWith(StringTable.cmj(46866)) Then

            strNot = StringTable.cmj(45295)
            c_p_strExpression = c_p_strExpression.Substring(2).TrimStart

        End If

        lstrValues = c_p_strExpression.Split(";"c)

        If IsNumericValue(lstrValues(0)) = False Then

            Return StringTable.cmj(45290)

        End If

        strResult = c_p_strColumn & strNot & StringTable.cmj(45288) & lstrValues(0)

        lintUpperBound = lstrValues.GetUpperBound(0)

        For lintIndex As Integer = 1 To lintUpperBound

            If IsNumericValue(lstrValues(lintIndex)) = False Then

                Return StringTable.cmj(45290)

            End If

            strResult = strResult & StringTable.cmj(45282) & lstrValues(lintIndex)

        Next

        strResult &= StringTable.cmj(45280)

        Return strResult

    End Function

    ''' <summary>
    ''' List of dates, built as the list of numbers with each value read as a date.
    ''' </summary>
    Private Function BuildDateListFilter(ByVal c_p_strExpression As String, ByVal c_p_strColumn As String) As String

        Dim strNot As String = ""
        Dim astrDates As New List(Of String)
        Dim dteValue As Date

        If c_p_strExpression.StartsWith(StringTable.cmj(46866)) Then

            strNot = StringTable.cmj(45295)
            c_p_strExpression = c_p_strExpression.Substring(2).TrimStart

        End If

        For Each strValue As String In c_p_strExpression.Split(";"c)

            ' Parsing uses the current culture. An empty item, for example from a trailing ";",
            ' fails the list, unlike in string lists.
            If Not Date.TryParse(strValue.Trim, dteValue) Then
                Return StringTable.cmj(45290)
            End If

            ' DateTime columns keep the time of day; Date columns get the date-only literal.
            astrDates.Add(If(_eColumnType = eFilterTextBoxColumnType.DateTime, FormatSqlDateTime(dteValue), FormatSqlDate(dteValue)))

        Next

        Return c_p_strColumn & strNot & StringTable.cmj(45288) & String.Join(StringTable.cmj(45282), astrDates.ToArray) & StringTable.cmj(45280)

    End Function

    ''' <summary>
    ''' Number of wildcards in the value.
    ''' </summary>
    Private Function CountJokers(ByVal c_p_strValue As String) As Integer

        ' Guards against division by zero if the wildcard is empty.
        If String.IsNullOrEmpty(_strWildcard) Then Return 0
        ' Counts wildcards from the length removed. For example, a ten-character value that
        ' shrinks to eight with a one-character wildcard holds (10 - 8) \ 1 = 2.
        Return (c_p_strValue.Length - c_p_strValue.Replace(_strWildcard, "").Length) \ _strWildcard.Length

    End Function

    ''' <summary>
    ''' A number as the filter writes it: digits, an optional sign and a point for decimals.
    ''' </summary>
    Private Function IsNumericValue(ByVal c_p_strValue As String) As Boolean

        Dim dblValue As Double
        ' Uses the invariant culture with NumberStyles.Float, so "2.5", "-3" and "1e3" pass but
        ' "1,000" does not.
        Return Double.TryParse(c_p_strValue.Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dblValue)

    End Function

    ''' <summary>
    ''' Turns a value holding one or two wildcards into LIKE predicates. Two wildcards are accepted
    ''' only at both ends, and any other count returns an empty string. Callers pass only 1 or 2
    ''' because they route 0 elsewhere and reject more than 2.
    ''' </summary>
    Private Function BuildJokerFilter(ByVal c_p_strValue As String, ByVal p_intJokers As Integer, ByVal c_p_strColumn As String) As String

        Dim strResult As String = ""

        Select Case p_intJokers

            Case 2

                If c_p_strValue.StartsWith(_strWildcard) AndAlso c_p_strValue.EndsWith(_strWildcard) Then

                    strResult = c_p_strColumn & StringTable.cmj(45297) & c_p_strValue & StringTable.cmj(45257)

                Else

                    strResult = StringTable.cmj(45299)

                End If

            Case 1

                If c_p_strValue.StartsWith(_strWildcard) OrElse c_p_strValue.EndsWith(_strWildcard) Then

                    strResult = c_p_strColumn & StringTable.cmj(45297) & c_p_strValue & StringTable.cmj(45257)

                Else

                    ' A single wildcard inside the value splits it into two patterns that both
                    ' keep the wildcard, combined inside table strings. For example, "ab",
                    ' wildcard, "cd" gives "ab" plus wildcard, and wildcard plus "cd".
                    strResult = StringTable.cmj(45255) & c_p_strColumn & StringTable.cmj(45297) & c_p_strValue.Substring(0, c_p_strValue.IndexOf(_strWildcard) + 1) & StringTable.cmj(45252) & c_p_strColumn & StringTable.cmj(45297) & c_p_strValue.Substring(c_p_strValue.IndexOf(_strWildcard)) & StringTable.cmj(45277)

                End If

        End Select

        Return strResult

    End Function

#End Region

End Class
