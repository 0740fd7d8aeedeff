/*
 * Turns a filter text typed for a column into a query condition string, choosing the parser from
 * the column's data type and the wording from the engine. BuildFilter is the entry point:
 * SetEngineLiterals refreshes the wildcard and boolean literals, GetCondition builds one condition
 * per name in FieldName, and GetColumnCondition qualifies each name (relation, alias, cast) before
 * handing the text to the space-splitting or single-line path. Those paths end in the boolean,
 * text-match, per-type list or range scanners, which return fixed DB.vswFilter.a values when the
 * text cannot be read. The scanners share m_wildcard, the literals and m_datePrefix;
 * GetSimpleCondition resets m_datePrefix, and the date converters then read and set it within one
 * term. Is_a_list, GetListOfValues, ContainsUniqueValue and GetUniqueValue inspect raw text
 * without changing any state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace CalreVo.Wpf
{
    public partial class vswFilter
    {
        #region " Private variables "

        /// <summary>
        /// Selects the SQL Server wording or the other engine's in SetEngineLiterals, FormatDate,
        /// FormatDateTime, ConvertDateBound and ConvertColumn. ConvertColumn also has a separate
        /// branch for the enum's default value.
        /// </summary>
        private eVswFilterEngine m_engine;
        /// <summary>
        /// Column data type. GetTermCondition and GetTypedCondition dispatch on it, and the
        /// scanners use it to decide which characters are legal in a value.
        /// </summary>
        private eVswDataType m_dataType;
        /// <summary>
        /// When true, GetColumnCondition splits the text on spaces and builds one condition per
        /// word instead of reading the line as one term.
        /// </summary>
        private bool m_spaceSeparator = false;
        /// <summary>
        /// When true, ConvertColumn wraps numeric columns, SetEngineLiterals picks the cast boolean
        /// literals and FormatDate/FormatDateTime use the cast date form.
        /// </summary>
        private bool m_columnCast = false;
        /// <summary>
        /// Letter typed before the first relative date bound of a term; '\0' means none yet.
        /// GetSimpleCondition clears it per term, ConvertDateBound stores the first letter and
        /// rejects a later bound with a different one, and ConvertRelativeDate reads it as the
        /// unit.
        /// </summary>
        private char m_datePrefix;
        /// <summary>
        /// Date used for empty date bounds and for the bare-operator case in GetSimpleCondition.
        /// </summary>
        private DateTime m_minDate;
        /// <summary>
        /// Set only by SetRelation. While true, every name in FieldName is replaced by the relation
        /// column.
        /// </summary>
        private bool m_hasRelation;
        private string m_filterExpression = "";
        /// <summary>
        /// Text accepted by the last successful BuildFilter. It is cleared when the text is empty
        /// and left unchanged when a build fails.
        /// </summary>
        private string m_oldFilterText = "";
        /// <summary>
        /// BuildFilter treats a GetCondition result equal to this value as unreadable text. It can
        /// be changed through ErrorFlag.
        /// </summary>
        private string m_errorFlag = DB.vswFilter.a(0);
        private string m_fieldName = "";
        private string m_columnName = "";
        private string m_tableAlias = "";
        /// <summary>
        /// Initial value only. SetEngineLiterals overwrites this field and the two literals below
        /// at the start of every BuildFilter, using Engine and ColumnCast.
        /// </summary>
        private string m_wildcard = DB.vswFilter.a(345);
        private string m_trueLiteral = DB.vswFilter.a(346);
        private string m_falseLiteral = DB.vswFilter.a(347);
        /// <summary>
        /// When non-blank, SQL_True or SQL_False replaces the whole boolean condition, column
        /// included.
        /// </summary>
        private string m_sqlTrue = "";
        private string m_sqlFalse = "";
        private string m_sqlSelect = "";
        /// <summary>
        /// Read only by GetLikeCondition, for a plain term without wildcard or prefix, when the
        /// data type is the enum's default value.
        /// </summary>
        private eVswFilterOperator m_defaultOperator = eVswFilterOperator.Like;
        /// <summary>
        /// DateTime.ToString format, used for dates only with SQL Server and ColumnCast. When
        /// blank, a fixed format is used instead.
        /// </summary>
        private string m_sqlDateFormat = "";
        /// <summary>
        /// Set together by SetRelation and read by GetColumnCondition only while m_hasRelation is
        /// true.
        /// </summary>
        private string m_relationName = "";
        private string m_columnRelationName = "";

        #endregion

        #region " Constructors "

        public vswFilter()
        {
            // Default lower bound that the date paths use when a bound is empty. MinDate can
            // replace it.
            m_minDate = new DateTime(1900, 1, 1);
        }

        #endregion

        #region " Public Properties "

        /// <summary>
        /// Result of the last BuildFilter. It is empty after Clear, after an empty text and after a
        /// failed build.
        /// </summary>
        public string FilterExpression
        {
            get { return m_filterExpression; }
        }

        public string OldFilterText
        {
            get { return m_oldFilterText; }
        }

        /// <summary>
        /// Compared with the result of GetCondition in BuildFilter, so changing it changes which
        /// result counts as a failure.
        /// </summary>
        public string ErrorFlag
        {
            get { return m_errorFlag; }
            set { m_errorFlag = value; }
        }

        /// <summary>
        /// May hold several names separated by ';'. GetCondition builds one condition per name and
        /// joins them.
        /// </summary>
        public string FieldName
        {
            get { return m_fieldName; }
            set { m_fieldName = value; }
        }

        public string ColumnName
        {
            get { return m_columnName; }
            set { m_columnName = value; }
        }

        public eVswDataType ColumnType
        {
            get { return m_dataType; }
            set { m_dataType = value; }
        }

        public bool ColumnCast
        {
            get { return m_columnCast; }
            set { m_columnCast = value; }
        }

        public eVswFilterEngine Engine
        {
            get { return m_engine; }
            set { m_engine = value; }
        }

        /// <summary>
        /// Prefixed to each column name in GetColumnCondition unless a relation is set, which takes
        /// priority.
        /// </summary>
        public string TableAlias
        {
            get { return m_tableAlias; }
            set { m_tableAlias = value; }
        }

        public eVswFilterOperator DefaultOperator
        {
            get { return m_defaultOperator; }
            set { m_defaultOperator = value; }
        }

        public string SQLDateFormat
        {
            get { return m_sqlDateFormat; }
            set { m_sqlDateFormat = value; }
        }

        public string SQL_False
        {
            get { return m_sqlFalse; }
            set { m_sqlFalse = value; }
        }

        public string SQL_True
        {
            get { return m_sqlTrue; }
            set { m_sqlTrue = value; }
        }

        public string SQL_Select
        {
            get { return m_sqlSelect; }
            set { m_sqlSelect = value; }
        }

        /// <summary>
        /// separe chaque mot par un espace
        /// </summary>
        public bool SpaceSeparator
        {
            get { return m_spaceSeparator; }
            set { m_spaceSeparator = value; }
        }

        public DateTime MinDate
        {
            get { return m_minDate; }
            set { m_minDate = value; }
        }

        #endregion

        #region " Public Methods "

        public void SetRelation(string p_strRelationName, string p_strColumnRelationName)
        {
            // Both names must be non-null, since Trim is called on each, and non-blank after
            // trimming. Otherwise the relation is switched off but the previous names stay in the
            // fields. The single '&' evaluates both sides.
            if (!string.IsNullOrWhiteSpace(p_strColumnRelationName.Trim()) & !string.IsNullOrWhiteSpace(p_strRelationName.Trim()))
            {
                m_relationName = p_strRelationName;
                m_columnRelationName = p_strColumnRelationName;
                m_hasRelation = true;
            }
            else
            {
                m_hasRelation = false;
            }

        }

        public bool Is_a_list(string p_FilterText)
        {
            // '=' counts as an operator here but ';' does not, so "12;15" is a list while ">5" and
            // "a*" are not.
            char[] separators = new char[] { '<', '>', ':', '*', '%', '=' };

            // A null argument throws here, because Trim is called before the test.
            if (string.IsNullOrWhiteSpace(p_FilterText.Trim()))
                return false;

            // When the text starts with DB.vswFilter.a(1), its first two characters are dropped
            // before the separator test.
            if ((p_FilterText.StartsWith(DB.vswFilter.a(1))))
            {
                p_FilterText = p_FilterText.Substring(2);
            }

            if ((p_FilterText.Replace("rtf1rtf", "").IndexOfAny(separators) == -1))
            {
                return true;
            }

            return false;

        }

        public List<string> GetListOfValues(string p_FilterText, out bool p_Exclusion)
        {
            List<string> values = new List<string>();

            string[] items = null;

            // Stays false unless the text starts with DB.vswFilter.a(2). In that case the first
            // two characters are removed and the rest is split.
            p_Exclusion = false;

            if (!string.IsNullOrWhiteSpace(p_FilterText.Trim()))
            {
                if ((p_FilterText.StartsWith(DB.vswFilter.a(2))))
                {
                    p_Exclusion = true;
                    p_FilterText = p_FilterText.Substring(2);
                }

                // Empty pieces are removed but the others are kept untrimmed, so "a;;b " gives "a"
                // and "b ".
                items = p_FilterText.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

                if (items.Length != 0)
                    values = items.ToList();

            }

            // Blank text returns an empty list. Null throws, because Trim is called first.
            return values;

        }

        public bool ContainsUniqueValue(string p_FilterText)
        {
            // Unlike Is_a_list, ';' counts as a separator here and '=' does not, so "=12" is a
            // unique value while "1;2" is not.
            char[] separators = new char[] { '<', '>', ';', ':', '*', '%' };

            if ((!(string.IsNullOrWhiteSpace(p_FilterText.Trim()))))
            {
                // For a boolean column, any non-blank text counts as a unique value.
                if (m_dataType == eVswDataType.Boolean)
                    return true;

                // Only the exact spellings "not=" and "Not=" are removed before the test.
                if ((p_FilterText.Replace("not=", "").Replace("Not=", "").IndexOfAny(separators) == -1))
                {
                    return true;
                }
            }

            return false;

        }

        public string GetUniqueValue(string p_FilterText)
        {
            if (ContainsUniqueValue(p_FilterText))
            {
                // Every '=' is removed and trailing white space trimmed, so "=12 " gives "12".
                // Text that is not a unique value gives "".
                return p_FilterText.Replace("=", "").TrimEnd(default(char[]));
            }
            return "";

        }

        public void Clear()
        {
            // OldFilterText is kept; only the expression is reset.
            m_filterExpression = "";
        }

        /// <summary>
        /// Builds FilterExpression from the filter text typed for the column (trimmed in place). An
        /// empty text clears the filter; false when the text cannot be read (FilterExpression then
        /// stays empty).
        /// </summary>
        public bool BuildFilter(ref string p_FilterText)
        {
            // Literals are refreshed first because CountWildcards and the text-match builders read
            // m_wildcard during this build.
            SetEngineLiterals();
            m_filterExpression = "";
            // Null counts as empty, and the trimmed text is written back to the caller through
            // ref.
            p_FilterText = (p_FilterText ?? "").Trim();

            if (p_FilterText.Length == 0)
            {
                m_oldFilterText = "";
                return true;
            }

            string condition = GetCondition(p_FilterText);
            // On failure, OldFilterText keeps the text of the previous successful build.
            if (condition == m_errorFlag)
                return false;

            m_filterExpression = condition;
            m_oldFilterText = p_FilterText;
            return true;
        }

        #endregion

        /// <summary>
        /// Recherche a tester
        /// </summary>
        /// <param name="p_search">Recherche</param>
        private string GetCondition(string p_search)
        {
            // FieldName is split on ';'. An empty FieldName still yields one empty name, so
            // columns[0] always exists.
            string[] columns = m_fieldName.Split(';');
            string condition = GetColumnCondition(p_search, columns[0]);

            // When the first column's result is not DB.vswFilter.a(3), each further column's
            // condition is appended with a(348) and the whole is wrapped in a(349)/a(350), even
            // for a single column. For example, "A;B" gives a(349)+cond(A)+a(348)+cond(B)+a(350).
            if (condition != DB.vswFilter.a(3))
            {
                for (int index = 1; index < columns.Length; index++)
                {
                    condition = condition + DB.vswFilter.a(348) + GetColumnCondition(p_search, columns[index]);
                }

                condition = DB.vswFilter.a(349) + condition + DB.vswFilter.a(350);
            }

            return condition;

        }

        /// <summary>
        /// Retourne la condition d'une colonne
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetColumnCondition(string p_search, string p_column)
        {
            string column = null;

            // A relation takes priority over the alias and ignores p_column, so every name in
            // FieldName maps to the same relation column. The alias is joined to the name with
            // DB.vswFilter.a(6).
            if (m_hasRelation)
            {
                column = DB.vswFilter.a(4) + m_relationName + DB.vswFilter.a(5) + m_columnRelationName;
            }
            else if (!string.IsNullOrWhiteSpace(m_tableAlias))
            {
                column = m_tableAlias + DB.vswFilter.a(6) + p_column;
            }
            else
            {
                column = p_column;
            }

            // The cast is applied after qualification, so it wraps the alias or relation form.
            if (m_columnCast)
            {
                column = ConvertColumn(column);
            }

            if (m_spaceSeparator)
            {
                return GetConditionWithSpace(p_search, column);
            }
            else
            {
                return GetConditionWithoutSpace(p_search, column);
            }

        }

        /// <summary>
        /// Retourne la condition d'une ligne de recherche sans espace
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetConditionWithoutSpace(string p_search, string p_column)
        {
            // When DB.vswFilter.a(351) occurs anywhere but at the start, every occurrence is
            // replaced by a(352). When it is at the start, the text is left as is.
            if (p_search.Contains(DB.vswFilter.a(351)))
            {
                if (!p_search.StartsWith(DB.vswFilter.a(351)))
                {
                    p_search = p_search.Replace(DB.vswFilter.a(351), DB.vswFilter.a(352));
                }
            }

            // DB.vswFilter.a(353) is removed only for this test. Finding a(354) routes the text to
            // GetTypedCondition; otherwise the line is read as one term.
            if (p_search.Replace(DB.vswFilter.a(353), "").IndexOf(DB.vswFilter.a(354)) > -1)
            {
                return GetTypedCondition(p_search, p_column);
            }

            return GetTermCondition(p_search, p_column);
        }

        /// <summary>
        /// Retourne la condition d'une ligne de recherche avec espace
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetConditionWithSpace(string p_search, string p_column)
        {
            string condition = "";
            // The text is split on single spaces, so runs of spaces give empty words, which are
            // skipped without being counted.
            string[] words = p_search.Split(' ');
            int count = 0;

            for (int index = 0; index < words.Length; index++)
            {
                if (!string.IsNullOrWhiteSpace(words[index]))
                {
                    // The first word stands alone. The second wraps both as
                    // a(355)+c1+a(356)+c2+a(357), and each later word appends a(358)+c+a(357).
                    // Three words give a(355) c1 a(356) c2 a(357) a(358) c3 a(357).
                    if (count == 0)
                    {
                        condition = GetTermCondition(words[index], p_column);
                    }
                    else if (count == 1)
                    {
                        condition = DB.vswFilter.a(355) + condition + DB.vswFilter.a(356) + GetTermCondition(words[index], p_column) + DB.vswFilter.a(357);
                    }
                    else
                    {
                        condition = condition + DB.vswFilter.a(358) + GetTermCondition(words[index], p_column) + DB.vswFilter.a(357);
                    }

                    count = count + 1;
                }
            }

            // Text made only of spaces returns "". A word's result is embedded exactly as its term
            // builder returned it.
            return condition;
        }

        /// <summary>
        /// Condition of one search term, by column type: true/false words for booleans, text
        /// matching for strings, values and bounds for numbers, dates and durations.
        /// </summary>
        private string GetTermCondition(string p_search, string p_column)
        {
            switch (m_dataType)
            {
                case eVswDataType.Boolean:
                    return GetBooleanCondition(p_search, p_column);
                case eVswDataType.String:
                case eVswDataType.Text:
                    return GetLikeCondition(p_search, p_column);
                default:
                    return GetSimpleCondition(p_search, p_column);
            }
        }

        /// <summary>
        /// Retourne la condition d'une ligne de recherche simple avec espace ou sans
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetSimpleCondition(string p_search, string p_column)
        {
            // Scans the term once, character by character, with part as the state: 0 nothing read,
            // 1 after '<', 2 after '>', 3 an equality value. Each transition sets an operator text
            // from DB.vswFilter.a. The result is the equality condition if there is one, else the
            // greater condition optionally joined to the less one, else the less one.
            string condition = "";
            string lessOperator = "";
            string greaterOperator = "";
            string equalOperator = "";
            string greaterColumn = "";
            string equalColumn = "";
            string lessColumn = "";
            string lessValue = "";
            string greaterValue = "";
            string equalValue = "";
            // Join between the greater and the less bound. A date equality whose operator is
            // DB.vswFilter.a(45) replaces it with a(46).
            string joinText = DB.vswFilter.a(7);
            char current = '\0';
            bool valid = true;
            bool hasDecimalPoint = false;
            short part = 0;
            // Cleared per call so that a relative-date unit from an earlier term or column does
            // not apply to this one.
            m_datePrefix = '\0';

            // For types other than the two time spans, text containing DB.vswFilter.a(8) or a(12)
            // is rewritten before scanning: a prefix is added and the found text is replaced.
            if (m_dataType != eVswDataType.MinTimeSpan & m_dataType != eVswDataType.IntTimeSpan)
            {
                if (p_search.IndexOf(DB.vswFilter.a(8)) > -1)
                {
                    p_search = DB.vswFilter.a(9) + p_search.Replace(DB.vswFilter.a(10), DB.vswFilter.a(11));
                }

                if (p_search.IndexOf(DB.vswFilter.a(12)) > -1)
                {
                    p_search = DB.vswFilter.a(13) + p_search.Replace(DB.vswFilter.a(14), DB.vswFilter.a(15));
                }

            }

            // A text that is exactly DB.vswFilter.a(16) or a(17) gets a value appended, so the
            // value check after the loop passes. Dates get MinDate, with the column wrapped around
            // the same date; other types get a(21).
            if (p_search == DB.vswFilter.a(16) || p_search == DB.vswFilter.a(17))
            {
                if (m_dataType == eVswDataType.Date || m_dataType == eVswDataType.DateTime)
                {
                    p_column = DB.vswFilter.a(18) + p_column + DB.vswFilter.a(19) + FormatDate(m_minDate) + DB.vswFilter.a(20);

                    p_search = p_search + FormatDate(m_minDate);
                }
                else
                {
                    p_search = p_search + DB.vswFilter.a(21);
                }
            }

            greaterColumn = p_column;
            equalColumn = p_column;
            lessColumn = p_column;

            int index = 0;
            // The loop runs until the end of the text or until valid turns false.
            while ((index < p_search.Length & valid))
            {
                current = p_search[index];
                if (char.IsDigit(current))
                {
                    // A digit extends the value of the current state. A first digit with no
                    // operator opens an equality, so "12" gives equalOperator a(22) and equalValue
                    // "12".
                    switch (part)
                    {
                        case 1:
                            lessValue = lessValue + current.ToString();
                            break;
                        case 2:
                            greaterValue = greaterValue + current.ToString();
                            break;
                        case 3:
                            equalValue = equalValue + current.ToString();
                            break;
                        case 0:
                            part = 3;
                            equalOperator = DB.vswFilter.a(22);
                            equalValue = current.ToString();
                            break;
                    }
                }
                else if ((current == '.'))
                {
                    // A '.' is legal only for Decimal and Pourcent, and only once per value, since
                    // hasDecimalPoint is reset only by '<', '>' or '='. At the start of a value it
                    // begins a fixed text, and after a digit it is appended. In any other position
                    // or type, dates included, it makes the text invalid.
                    if ((m_dataType == eVswDataType.Decimal | m_dataType == eVswDataType.Pourcent))
                    {
                        if ((!hasDecimalPoint))
                        {
                            switch (part)
                            {
                                case 1:
                                    if ((lessValue.Length == 0))
                                    {
                                        lessValue = DB.vswFilter.a(23);
                                    }
                                    else if (char.IsDigit(lessValue[lessValue.Length - 1]))
                                    {
                                        lessValue = lessValue + DB.vswFilter.a(24);
                                    }
                                    else
                                    {
                                        valid = false;
                                    }

                                    break;
                                case 2:
                                    if ((greaterValue.Length == 0))
                                    {
                                        greaterValue = DB.vswFilter.a(25);
                                    }
                                    else if (char.IsDigit(greaterValue[greaterValue.Length - 1]))
                                    {
                                        greaterValue = greaterValue + DB.vswFilter.a(26);
                                    }
                                    else
                                    {
                                        valid = false;
                                    }

                                    break;
                                case 3:
                                    if ((equalValue.Length == 0))
                                    {
                                        equalValue = DB.vswFilter.a(27);
                                    }
                                    else if (char.IsDigit(equalValue[equalValue.Length - 1]))
                                    {
                                        equalValue = equalValue + DB.vswFilter.a(28);
                                    }
                                    else
                                    {
                                        valid = false;
                                    }

                                    break;
                                default:
                                    part = 3;
                                    equalOperator = DB.vswFilter.a(29);
                                    equalValue = DB.vswFilter.a(30);
                                    break;
                            }

                            hasDecimalPoint = true;
                        }
                        else
                        {
                            valid = false;
                            break;
                        }
                    }
                    else
                    {
                        valid = false;
                        break;
                    }
                }
                else if ((current == '-'))
                {
                    // For Decimal and Integer, a '-' is a sign and is allowed only as the first
                    // character of a value. So "<-5" gives lessValue "-5" while "5-" is invalid;
                    // Pourcent rejects it.
                    if ((m_dataType == eVswDataType.Decimal | m_dataType == eVswDataType.Integer))
                    {
                        switch (part)
                        {
                            case 1:
                                if ((lessValue.Length == 0))
                                {
                                    lessValue = current.ToString();
                                }
                                else
                                {
                                    valid = false;
                                }

                                break;
                            case 2:
                                if ((greaterValue.Length == 0))
                                {
                                    greaterValue = current.ToString();
                                }
                                else
                                {
                                    valid = false;
                                }

                                break;
                            case 3:
                                if ((equalValue.Length == 0))
                                {
                                    equalValue = current.ToString();
                                }
                                else
                                {
                                    valid = false;
                                }

                                break;
                            default:
                                part = 3;
                                equalOperator = DB.vswFilter.a(31);
                                equalValue = current.ToString();
                                break;
                        }
                    }
                    else if (m_dataType == eVswDataType.Date | m_dataType == eVswDataType.DateTime | m_dataType == eVswDataType.MinTimeSpan | m_dataType == eVswDataType.IntTimeSpan)
                    {
                        switch (part)
                        {
                            case 1:
                                lessValue = lessValue + current.ToString();
                                break;
                            case 2:
                                greaterValue = greaterValue + current.ToString();
                                break;
                            case 3:
                                equalValue = equalValue + current.ToString();
                                break;
                            default:
                                part = 3;
                                equalOperator = DB.vswFilter.a(32);
                                equalValue = current.ToString();
                                break;
                        }
                    }
                    else
                    {
                        valid = false;
                        break;
                    }
                }
                else if ((current == '<'))
                {
                    // '<' opens a less bound at the start, or after a greater bound that already
                    // has a value, as in ">2<9". After an equality or a second '<', the text is
                    // invalid.
                    switch (part)
                    {
                        case 1:
                        case 3:
                            valid = false;
                            break;
                        case 2:
                            if ((lessOperator.Length > 0))
                            {
                                valid = false;
                                break;
                            }
                            else if ((greaterValue.Length == 0))
                            {
                                valid = false;
                                break;
                            }
                            else
                            {
                                part = 1;
                                lessOperator = DB.vswFilter.a(33);
                            }

                            break;
                        case 0:
                            part = 1;
                            lessOperator = DB.vswFilter.a(34);
                            break;
                    }

                    hasDecimalPoint = false;
                }
                else if ((current == '>'))
                {
                    // '>' opens a greater bound at the start or after a less value, as in "<9>2".
                    // Directly after '<', it turns "<>" into an equality with a(35) and drops the
                    // less operator. After an equality or a second '>', the text is invalid.
                    switch (part)
                    {
                        case 1:
                            if ((greaterOperator.Length > 0))
                            {
                                valid = false;
                            }
                            else if ((lessValue.Length == 0))
                            {
                                part = 3;
                                equalOperator = DB.vswFilter.a(35);
                                lessOperator = "";
                            }
                            else
                            {
                                part = 2;
                                greaterOperator = DB.vswFilter.a(36);
                            }

                            break;
                        case 2:
                        case 3:
                            valid = false;
                            break;
                        default:
                            part = 2;
                            greaterOperator = DB.vswFilter.a(38);
                            break;
                    }

                    hasDecimalPoint = false;
                }
                else if ((current == '='))
                {
                    // '=' extends a lone a(39) or a(41) operator before any value is read, and
                    // starts an equality at the beginning. Anywhere else it makes the text
                    // invalid.
                    switch (part)
                    {
                        case 1:
                            if (((lessOperator == DB.vswFilter.a(39) & lessValue.Length == 0)))
                            {
                                lessOperator = lessOperator + DB.vswFilter.a(40);
                            }
                            else
                            {
                                valid = false;
                            }

                            break;
                        case 2:
                            if (((greaterOperator == DB.vswFilter.a(41) & greaterValue.Length == 0)))
                            {
                                greaterOperator = greaterOperator + DB.vswFilter.a(42);
                            }
                            else
                            {
                                valid = false;
                            }

                            break;
                        case 3:
                            valid = false;
                            break;
                        default:
                            part = 3;
                            equalOperator = DB.vswFilter.a(43);
                            break;
                    }

                    hasDecimalPoint = false;
                }
                else if ((m_dataType == eVswDataType.Date | m_dataType == eVswDataType.DateTime | m_dataType == eVswDataType.MinTimeSpan | m_dataType == eVswDataType.IntTimeSpan))
                {
                    switch (part)
                    {
                        case 1:
                            lessValue = lessValue + current.ToString();
                            break;
                        case 2:
                            greaterValue = greaterValue + current.ToString();
                            break;
                        case 3:
                            equalValue = equalValue + current.ToString();
                            break;
                        default:
                            part = 3;
                            equalOperator = DB.vswFilter.a(44);
                            equalValue = current.ToString();
                            break;
                    }
                }
                else
                {
                    valid = false;
                    break;
                }
                index = index + 1;
            }


            switch (m_dataType)
            {
                case eVswDataType.Date:
                case eVswDataType.DateTime:
                    // For dates, an equality on a digit-leading value becomes a range on that same
                    // value through the greater and less bounds. The equality is then cleared, so
                    // the output is greater + join + less. A letter-leading value is instead
                    // converted in place as a relative date.
                    if ((equalOperator.Length > 0))
                    {
                        if ((equalValue.Length == 0))
                        {
                            valid = false;
                        }
                        else if (char.IsDigit(equalValue[0]))
                        {
                            if ((equalOperator == DB.vswFilter.a(45)))
                            {
                                joinText = DB.vswFilter.a(46);
                                lessOperator = DB.vswFilter.a(47);
                                lessValue = equalValue;
                                greaterOperator = DB.vswFilter.a(48);
                                greaterValue = equalValue;
                            }
                            else
                            {
                                lessOperator = DB.vswFilter.a(49);
                                lessValue = equalValue;
                                greaterOperator = DB.vswFilter.a(50);
                                greaterValue = equalValue;
                            }

                            equalOperator = "";
                            equalValue = "";
                        }
                        else
                        {
                            valid = ConvertDateBound(ref equalColumn, ref equalOperator, ref equalValue);
                        }

                    }

                    // Greater is converted before less, so a prefix letter stored by an earlier
                    // bound sets the unit for, or must match, the later ones. A bound that was
                    // never typed has an empty value and becomes MinDate, but it is emitted only
                    // if its operator is non-empty.
                    if (valid)
                        valid = ConvertDateBound(ref greaterColumn, ref greaterOperator, ref greaterValue);

                    if (valid)
                        valid = ConvertDateBound(ref lessColumn, ref lessOperator, ref lessValue);

                    break;
                case eVswDataType.MinTimeSpan:
                case eVswDataType.IntTimeSpan:
                    // Time-span values are replaced by their total minutes. Validity is not
                    // rechecked, and the converter's return value is ignored.
                    ConvertTimeSpan(ref lessValue);
                    ConvertTimeSpan(ref greaterValue);
                    ConvertTimeSpan(ref equalValue);
                    break;
                default:
                    // For other types, an operator with no value, as in "<" or ">=", makes the
                    // text invalid.
                    if (((!(string.IsNullOrWhiteSpace(equalOperator))) & (string.IsNullOrWhiteSpace(equalValue))))
                        valid = false;
                    if (((!(string.IsNullOrWhiteSpace(lessOperator))) & (string.IsNullOrWhiteSpace(lessValue))))
                        valid = false;
                    if (((!(string.IsNullOrWhiteSpace(greaterOperator))) & (string.IsNullOrWhiteSpace(greaterValue))))
                        valid = false;
                    break;
            }

            if (valid)
            {
                // For integer text ">2<9" this gives greaterColumn + greaterOperator + "2" +
                // joinText + lessColumn + lessOperator + "9".
                if ((equalOperator.Length > 0))
                {
                    condition = equalColumn + equalOperator + equalValue;
                }
                else if ((greaterOperator.Length > 0))
                {
                    condition = greaterColumn + greaterOperator + greaterValue;
                    if ((lessOperator.Length > 0))
                        condition = condition + joinText + lessColumn + lessOperator + lessValue;
                }
                else
                {
                    condition = lessColumn + lessOperator + lessValue;
                }

            }
            else
            {
                // Unreadable text yields DB.vswFilter.a(51).
                condition = DB.vswFilter.a(51);
            }

            return condition;

        }

        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetLikeCondition(string p_search, string p_column)
        {
            // Builds the text-match condition for one term. result starts as a(52) and
            // operatorText as a(77), the same text the later StartsWith test checks. notText stays
            // empty unless a negation form is found.
            string result = DB.vswFilter.a(52);
            string notText = "";
            string operatorText = DB.vswFilter.a(77);
            int wildcardCount = 0;

            // DB.vswFilter.a(375) is first turned into a(61), and a(61) becomes a(62) only after
            // the two prefix rewrites, so those rewrites see the intermediate text.
            p_search = p_search.Replace(DB.vswFilter.a(375), DB.vswFilter.a(61));

            if (p_search.IndexOf(DB.vswFilter.a(53)) > -1)
            {
                p_search = DB.vswFilter.a(54) + p_search.Replace(DB.vswFilter.a(55), DB.vswFilter.a(56));
            }

            if (p_search.IndexOf(DB.vswFilter.a(57)) > -1)
            {
                p_search = DB.vswFilter.a(58) + p_search.Replace(DB.vswFilter.a(59), DB.vswFilter.a(60));
            }

            p_search = p_search.Replace(DB.vswFilter.a(61), DB.vswFilter.a(62));
            // Wildcards are counted before the negation prefix and the quotes are removed.
            wildcardCount = CountWildcards(p_search);

            // A term exactly equal to a(63) empties the search, uses a(63) as the operator, wraps
            // the column in a(68)/a(69) and sets notText to a(64).
            if ((p_search == DB.vswFilter.a(63)))
            {
                notText = DB.vswFilter.a(64);
                operatorText = DB.vswFilter.a(63);
                p_search = "";
                p_column = DB.vswFilter.a(68) + p_column + DB.vswFilter.a(69);
            }
            else if (p_search.StartsWith(DB.vswFilter.a(70)))
            {
                notText = DB.vswFilter.a(71);
                operatorText = DB.vswFilter.a(72);
                p_search = p_search.Substring(2);
                p_column = DB.vswFilter.a(73) + p_column + DB.vswFilter.a(74);
            }

            // Trailing white space and surrounding single or double quotes are removed, then a(75)
            // is replaced by a(76).
            p_search = p_search.TrimEnd(default(char[])).Trim('\'', '"');
            p_search = p_search.Replace(DB.vswFilter.a(75), DB.vswFilter.a(76));


            // This form and the next are accepted only when the data type is the enum's default
            // value; other types get a(80) or a(83). The next form is read by GetSimpleCondition
            // as a comparison.
            if (p_search.StartsWith(DB.vswFilter.a(77)))
            {

                if (m_dataType == default(eVswDataType))
                {
                    result = p_column + operatorText + DB.vswFilter.a(78) + p_search.Substring(1) + DB.vswFilter.a(79);
                }
                else
                {
                    result = DB.vswFilter.a(80);
                }

            }
            else if (p_search.StartsWith(DB.vswFilter.a(81)) || p_search.StartsWith(DB.vswFilter.a(82)))
            {
                if (m_dataType == default(eVswDataType))
                {
                    result = GetSimpleCondition(p_search, p_column);
                }
                else
                {
                    result = DB.vswFilter.a(83);
                }

            }
            else if ((p_search == m_wildcard))
            {
                if (m_engine == eVswFilterEngine.SQLServer)
                {
                    result = DB.vswFilter.a(84) + p_column + DB.vswFilter.a(85);
                }
                else
                {
                    result = DB.vswFilter.a(88) + p_column + DB.vswFilter.a(85);
                }

            }
            else if (wildcardCount > 2)
            {
                result = DB.vswFilter.a(90);
            }
            else if (wildcardCount > 0)
            {
                // One or two wildcards go to GetWildcardCondition. notText is prefixed unless that
                // call returned a(91).
                result = GetWildcardCondition(p_search, wildcardCount, p_column);

                if (result != DB.vswFilter.a(91))
                {
                    result = notText + result;
                }

            }
            else if (m_dataType != default(eVswDataType))
            {
                result = notText + p_column + DB.vswFilter.a(106) + m_wildcard + p_search + m_wildcard + DB.vswFilter.a(107);
            }
            else if (string.IsNullOrWhiteSpace(p_search))
            {
                result = p_column + operatorText + DB.vswFilter.a(92) + p_search + DB.vswFilter.a(93);
            }
            else
            {
                // The default type follows DefaultOperator. Equal compares exactly through
                // operatorText, without notText, and StartsWith appends the wildcard.
                // StartsWithNumber_LikeString builds two matches for numeric text, one with the
                // wildcard only after it and one with it before and after; other text gets a
                // contains match. Any other value also gets a contains match.
                switch (m_defaultOperator)
                {
                    case eVswFilterOperator.Equal:
                        {
                            result = p_column + operatorText + DB.vswFilter.a(95) + p_search + DB.vswFilter.a(96);
                            break;
                        }

                    case eVswFilterOperator.StartsWith:
                        {
                            result = notText + p_column + DB.vswFilter.a(97) + p_search + m_wildcard + DB.vswFilter.a(98);
                            break;
                        }

                    case eVswFilterOperator.StartsWithNumber_LikeString:
                        {
                            // String containing a Number
                            if (NumericHelper.IsNumeric(p_search))
                            {
                                result = notText + DB.vswFilter.a(100) + p_column + DB.vswFilter.a(101) + p_search + m_wildcard + DB.vswFilter.a(102) + p_column + DB.vswFilter.a(103) + m_wildcard + DB.vswFilter.a(104) + p_search + m_wildcard + DB.vswFilter.a(105);
                            }
                            else
                            {
                                result = notText + p_column + DB.vswFilter.a(106) + m_wildcard + p_search + m_wildcard + DB.vswFilter.a(107);
                            }

                            break;
                        }

                    default:
                        {
                            result = notText + p_column + DB.vswFilter.a(108) + m_wildcard + p_search + m_wildcard + DB.vswFilter.a(109);
                            break;
                        }

                }

            }

            return result;

        }

        private string GetBooleanCondition(string p_search, string p_column)
        {
            // Reads a yes/no word. A leading a(110) drops two characters and negates. The
            // lowercased word is compared with nine true words and seven false words, and anything
            // else returns a(207).
            string condition = "";
            string value;
            bool negate = false;
            bool state = false;

            if (p_search.StartsWith(DB.vswFilter.a(110)))
            {
                p_search = p_search.Substring(2).TrimStart(default(char[]));
                negate = true;
            }

            value = p_search.Trim().ToLower();

            if (value == DB.vswFilter.a(112) || value == DB.vswFilter.a(113) || value == DB.vswFilter.a(114)
                || value == DB.vswFilter.a(115) || value == DB.vswFilter.a(116) || value == DB.vswFilter.a(117)
                || value == DB.vswFilter.a(118) || value == DB.vswFilter.a(119) || value == DB.vswFilter.a(120))
            {
                state = true;
            }
            else if (value == DB.vswFilter.a(123) || value == DB.vswFilter.a(124) || value == DB.vswFilter.a(125)
                || value == DB.vswFilter.a(126) || value == DB.vswFilter.a(127) || value == DB.vswFilter.a(373)
                || value == DB.vswFilter.a(374))
            {
                state = false;
            }
            else
            {
                return DB.vswFilter.a(207);
            }

            if (negate)
                state = !state;

            if (state)
            {
                // A non-blank SQL_True or SQL_False is used verbatim, without the column.
                if (string.IsNullOrWhiteSpace(m_sqlTrue))
                {
                    condition = p_column + DB.vswFilter.a(208) + m_trueLiteral;
                }
                else
                {
                    condition = m_sqlTrue;
                }

            }
            else if (string.IsNullOrWhiteSpace(m_sqlFalse))
            {
                // With ColumnCast, the false test names the false literal twice around the column,
                // through a(209), a(210) and a(211). Otherwise true and false use the same a(208)
                // comparison.
                if (m_columnCast)
                {
                    condition = DB.vswFilter.a(209) + p_column + DB.vswFilter.a(210) + m_falseLiteral + DB.vswFilter.a(211) + m_falseLiteral;
                }
                else
                {
                    condition = p_column + DB.vswFilter.a(208) + m_falseLiteral;
                }
            }
            else
            {
                condition = m_sqlFalse;
            }

            return condition;

        }

        /// <summary>
        /// Retourne la condition d'une ligne de recherche avec espace ou sans
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetTypedCondition(string p_search, string p_column)
        {
            // Reached from GetConditionWithoutSpace when a(354) is found. Boolean, MinTimeSpan and
            // every type not listed, IntTimeSpan included, return a(217).
            string condition = "";

            switch (m_dataType)
            {
                case eVswDataType.String:
                case eVswDataType.Text:
                    {
                        condition = GetStringCondition(p_search, p_column);
                        break;
                    }

                case eVswDataType.Integer:
                case eVswDataType.Decimal:
                case eVswDataType.Pourcent:
                    {
                        // Numeric text loses every a(214) and has a(215) replaced by a(216) before
                        // being checked.
                        p_search = p_search.Replace(DB.vswFilter.a(214), "").Replace(DB.vswFilter.a(215), DB.vswFilter.a(216));
                        condition = GetNumericCondition(p_search, p_column);
                        break;
                    }

                case eVswDataType.Date:
                case eVswDataType.DateTime:
                    {
                        // Date text is normalised by ConvertDateText before being split into
                        // terms.
                        p_search = ConvertDateText(p_search);
                        condition = GetDateCondition(p_search, p_column);
                        break;
                    }

                case eVswDataType.Boolean:
                case eVswDataType.MinTimeSpan:
                default:
                    {
                        condition = DB.vswFilter.a(217);
                        break;
                    }

            }
            return condition;

        }

        /// <summary>
        /// Retourne la condition d'une chaine de caractère
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetStringCondition(string p_search, string p_column)
        {
            string term = "";
            string condition = "";
            string result = "";
            string inList = "";
            string likeConditions = "";
            string notInList = "";
            string notLikeConditions = "";
            bool hasInList = false;
            bool hasLike = false;
            bool hasNotInList = false;
            bool hasNotLike = false;
            bool exclusion = false;
            bool grouped = false;
            int wildcardCount = 0;
            string[] terms = null;

            // Builds an include part and an exclude part from ';'-separated terms. '*' and '%'
            // both become m_wildcard; wildcard terms become match conditions, and plain terms
            // gather into one in-list per part.
            p_search = p_search.Replace("*", m_wildcard).Replace("%", m_wildcard);
            // a(366) becomes a(219) here, and a(219) is turned into a(220) in each term only after
            // the split.
            p_search = p_search.Replace(DB.vswFilter.a(366), DB.vswFilter.a(219)).Replace(DB.vswFilter.a(367), DB.vswFilter.a(368));

            terms = p_search.Split(';');

            for (int index = 0; index <= terms.GetUpperBound(0); index++)
            {
                term = terms[index].Replace(DB.vswFilter.a(219), DB.vswFilter.a(220)).TrimEnd(default(char[]));

                if ((term.Length == 0))
                    continue;

                // The two-character exclusion prefix may appear only once. It switches exclusion
                // on for that term and every later one, and a second occurrence returns a(222).
                if ((term.StartsWith(DB.vswFilter.a(221))))
                {
                    if (exclusion)
                    {
                        return DB.vswFilter.a(222);
                    }
                    exclusion = true;

                    term = term.Substring(2);
                }

                wildcardCount = CountWildcards(term);
                // More than two wildcards in any one term make the whole text fail.
                if ((wildcardCount > 2))
                {
                    return DB.vswFilter.a(222);
                }

                if (exclusion)
                {
                    // Excluded terms compare against the column wrapped in a(224)/a(225).
                    p_column = DB.vswFilter.a(224) + p_column + DB.vswFilter.a(225);

                    if ((wildcardCount > 0))
                    {
                        condition = GetWildcardCondition(term, wildcardCount, p_column);
                        if (condition == DB.vswFilter.a(222))
                        {
                            return DB.vswFilter.a(222);
                        }

                        // The first match condition starts the part. Later ones are joined with
                        // a(228) and mark the result as grouped.
                        if ((!hasNotLike))
                        {
                            notLikeConditions = condition;
                            hasNotLike = true;
                        }
                        else
                        {
                            notLikeConditions = notLikeConditions + DB.vswFilter.a(228) + condition;
                            grouped = true;
                        }
                    }
                    else if ((!hasNotInList))
                    {
                        // The first plain excluded term opens the in-list with the column and
                        // a(229); included terms use a(234). Later terms add a(230) and the term,
                        // and each list is closed with a(238) after the loop.
                        notInList = p_column + DB.vswFilter.a(229) + term;
                        hasNotInList = true;
                    }
                    else
                    {
                        notInList = notInList + DB.vswFilter.a(230) + term;
                    }
                }
                else
                {
                    if ((wildcardCount > 0))
                    {
                        condition = GetWildcardCondition(term, wildcardCount, p_column);

                        if (condition == DB.vswFilter.a(222))
                        {
                            return DB.vswFilter.a(222);
                        }

                        if ((!hasLike))
                        {
                            likeConditions = condition;
                            hasLike = true;
                        }
                        else
                        {
                            likeConditions = likeConditions + DB.vswFilter.a(228) + condition;
                            grouped = true;
                        }
                    }
                    else if ((!hasInList))
                    {
                        inList = p_column + DB.vswFilter.a(234) + term;
                        hasInList = true;
                    }
                    else
                    {
                        inList = inList + DB.vswFilter.a(230) + term;
                    }
                }

            }

            if (hasInList)
            {
                inList = inList + DB.vswFilter.a(238);
            }

            if (hasNotInList)
            {
                notInList = notInList + DB.vswFilter.a(238);
            }

            // Included matches come before the included in-list, joined by a(228), which also
            // counts as grouped.
            if (hasLike & hasInList)
            {
                result = likeConditions + DB.vswFilter.a(228) + inList;
                grouped = true;
            }
            else if (hasLike)
            {
                result = likeConditions;
            }
            else if (hasInList)
            {
                result = inList;
            }

            if (grouped)
            {
                // A grouped include part is wrapped in a(240)/a(241) only when exclusions follow
                // it.
                if (hasNotLike | hasNotInList)
                {
                    result = DB.vswFilter.a(240) + result + DB.vswFilter.a(241);
                }
            }

            // Exclusions are appended with a(242), match conditions before the in-list. For
            // example, "a;b*" followed by an excluded term c gives the wrapped (b* match a(228)
            // in-list of a), then a(242) and the excluded in-list for c.
            if (hasNotLike)
            {
                if ((result.Length > 0))
                {
                    result = result + DB.vswFilter.a(242);
                }

                result = result + notLikeConditions;
            }

            if (hasNotInList)
            {
                if ((result.Length > 0))
                {
                    result = result + DB.vswFilter.a(242);
                }

                result = result + notInList;
            }

            return result;

        }

        /// <summary>
        /// Retourne la condition d'un numerique
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetNumericCondition(string p_search, string p_column)
        {
            string condition = "";
            string notText = "";
            string[] values = null;

            // A leading a(245) removes two characters and puts a(369) after the column. Every ';'
            // value must pass NumericHelper.IsNumeric or the whole text returns a(246). "1;2;3"
            // gives column + notText + a(370) + "1" + a(371) + "2" + a(371) + "3" + a(372).
            if ((p_search.StartsWith(DB.vswFilter.a(245))))
            {
                notText = DB.vswFilter.a(369);
                p_search = p_search.Substring(2).TrimStart(default(char[]));
            }

            values = p_search.Split(';');

            if (!NumericHelper.IsNumeric(values[0]))
            {
                return DB.vswFilter.a(246);
            }

            condition = p_column + notText + DB.vswFilter.a(370) + values[0];

            for (int index = 1; index <= values.GetUpperBound(0); index++)
            {
                if (!NumericHelper.IsNumeric(values[index]))
                {
                    return DB.vswFilter.a(246);
                }

                condition = condition + DB.vswFilter.a(371) + values[index];
            }

            condition = condition + DB.vswFilter.a(372);

            return condition;

        }

        /// <summary>
        /// Retourne la condition d'une date
        /// </summary>
        /// <param name="p_search">Recherche</param>
        /// <param name="p_column">Colonne</param>
        private string GetDateCondition(string p_search, string p_column)
        {
            string term = null;
            string condition = "";
            bool exclusion = false;
            bool hasCondition = false;
            string[] terms = null;

            // Terms are ';'-separated, trimmed, and empty ones are skipped. Each becomes a
            // GetSimpleCondition range, and the ranges are joined by a(252).
            terms = p_search.Split(';');

            for (int index = 0; index <= terms.GetUpperBound(0); index++)
            {
                term = terms[index].Trim();

                if ((term.Length == 0))
                    continue;

                // The exclusion prefix a(249) is allowed once, and a second occurrence returns
                // a(250). From that term on, a(249) is put back before each term so
                // GetSimpleCondition sees it.
                if ((term.StartsWith(DB.vswFilter.a(249))))
                {
                    if (exclusion)
                    {
                        return DB.vswFilter.a(250);
                    }
                    exclusion = true;

                    term = term.Substring(2).TrimStart(default(char[]));
                }

                if (hasCondition)
                {
                    condition = condition + DB.vswFilter.a(252);
                }
                else
                {
                    hasCondition = true;
                }

                if (exclusion)
                {
                    condition = condition + GetSimpleCondition(DB.vswFilter.a(249) + term, p_column);
                }
                else
                {
                    condition = condition + GetSimpleCondition(term, p_column);
                }
            }

            return condition;

        }

        private int CountWildcards(string p_search)
        {
            // Compares each one-character substring with m_wildcard, so only a one-character
            // wildcard text is ever counted.
            int count = 0;

            for (int index = 0; index < p_search.Length; index++)
            {
                if (p_search.Substring(index, 1) == m_wildcard)
                {
                    count = count + 1;
                }
            }

            return count;

        }

        private string GetWildcardCondition(string p_search, int p_count, string p_column)
        {
            // Writing w for m_wildcard: one wildcard at either end gives a single match of the
            // whole term. One in the middle splits "abwcd" into a match on "abw" and one on "wcd",
            // joined by a(280) and wrapped by a(278)/a(282). Two wildcards are accepted only at
            // both ends, as "wabw"; otherwise a(275) is returned. Any other count returns "".
            string condition = "";

            switch (p_count)
            {
                case 1:
                    {
                        if (p_search.StartsWith(m_wildcard) || p_search.EndsWith(m_wildcard))
                        {
                            condition = p_column + DB.vswFilter.a(273) + p_search + DB.vswFilter.a(274);
                        }
                        else
                        {
                            condition = DB.vswFilter.a(278) + p_column + DB.vswFilter.a(273) + p_search.Substring(0, p_search.IndexOf(m_wildcard) + 1) + DB.vswFilter.a(280) + p_column + DB.vswFilter.a(273) + p_search.Substring(p_search.IndexOf(m_wildcard)) + DB.vswFilter.a(282);
                        }

                        break;
                    }

                case 2:
                    {
                        if (p_search.StartsWith(m_wildcard) & p_search.EndsWith(m_wildcard))
                        {
                            condition = p_column + DB.vswFilter.a(273) + p_search + DB.vswFilter.a(274);
                        }
                        else
                        {
                            condition = DB.vswFilter.a(275);
                        }

                        break;
                    }

            }

            return condition;

        }

        private void SetEngineLiterals()
        {
            // Runs at the start of every BuildFilter, so changes to Engine or ColumnCast take
            // effect on the next build. With ColumnCast, both engines use a(283)/a(284); without
            // it, each engine has its own pair.
            if (m_engine == eVswFilterEngine.SQLServer)
            {
                m_wildcard = DB.vswFilter.a(359);

                if (m_columnCast)
                {
                    m_trueLiteral = DB.vswFilter.a(283);
                    m_falseLiteral = DB.vswFilter.a(284);
                }
                else
                {
                    m_trueLiteral = DB.vswFilter.a(286);
                    m_falseLiteral = DB.vswFilter.a(285);
                }
            }
            else
            {
                m_wildcard = DB.vswFilter.a(287);

                if (m_columnCast)
                {
                    m_trueLiteral = DB.vswFilter.a(283);
                    m_falseLiteral = DB.vswFilter.a(284);
                }
                else
                {
                    m_trueLiteral = DB.vswFilter.a(290);
                    m_falseLiteral = DB.vswFilter.a(291);
                }
            }

        }

        /// <summary>
        /// dates
        /// </summary>
        private string FormatDate(DateTime p_date)
        {
            // SQL Server without cast uses a fixed format and delimiters. With cast, it uses
            // SQLDateFormat (a fixed format when blank) between a(295) on both sides. Other
            // engines use a(300) between a(299).
            if (m_engine == eVswFilterEngine.SQLServer)
            {
                if (!m_columnCast)
                {
                    return DB.vswFilter.a(292) + p_date.ToString(DB.vswFilter.a(293)) + DB.vswFilter.a(294);
                }

                if (string.IsNullOrWhiteSpace(m_sqlDateFormat))
                {
                    return DB.vswFilter.a(295) + p_date.ToString(DB.vswFilter.a(296)) + DB.vswFilter.a(295);
                }

                return DB.vswFilter.a(295) + p_date.ToString(m_sqlDateFormat) + DB.vswFilter.a(295);
            }

            return DB.vswFilter.a(299) + p_date.ToString(DB.vswFilter.a(300)) + DB.vswFilter.a(299);

        }

        /// <summary>
        /// dates
        /// </summary>
        private string FormatDateTime(DateTime p_date)
        {
            // Makes the same choices as FormatDate with a separate set of formats and delimiters.
            // ConvertDate uses it when the date has a time of day, and ConvertDateBound uses it
            // for MinDate.
            if (m_engine == eVswFilterEngine.SQLServer)
            {
                if (!m_columnCast)
                {
                    return DB.vswFilter.a(304) + p_date.ToString(DB.vswFilter.a(305)) + DB.vswFilter.a(306);
                }

                if ((string.IsNullOrWhiteSpace(m_sqlDateFormat)))
                {
                    return DB.vswFilter.a(307) + p_date.ToString(DB.vswFilter.a(308)) + DB.vswFilter.a(307);
                }

                return DB.vswFilter.a(307) + p_date.ToString(m_sqlDateFormat) + DB.vswFilter.a(307);
            }

            return DB.vswFilter.a(312) + p_date.ToString(DB.vswFilter.a(313)) + DB.vswFilter.a(312);

        }

        private string ConvertDateText(string p_search)
        {
            int position = 0;
            int limit = 0;
            string text = p_search;

            // Visits each occurrence of a(360) outside the last two characters, searching the
            // unchanged p_search, and rewrites text only when digits surround it. With 'N' three
            // places before, one character at the match is replaced by a(361). With white space
            // three or two places before, the one or two digits before and the text after are
            // rebuilt with a(362) or a(364) and a(363). Finally every a(365) is removed.
            limit = text.Length - 2;
            position = p_search.IndexOf(DB.vswFilter.a(360));

            while (position > -1 && position < limit)
            {
                if (position > 2)
                {
                    if (text[position - 3] == 'N')
                    {
                        if (char.IsDigit(text, position - 2) && char.IsDigit(text, position - 1) && (char.IsDigit(text, position + 1) & char.IsDigit(text, position + 2)))
                        {
                            text = text.Substring(0, position) + DB.vswFilter.a(361) + text.Substring(position + 1);
                        }
                    }
                    else if (char.IsWhiteSpace(text, position - 3))
                    {
                        if (char.IsDigit(text, position - 2) && char.IsDigit(text, position - 1) && (char.IsDigit(text, position + 1) & char.IsDigit(text, position + 2)))
                        {
                            text = text.Substring(0, position - 3) + DB.vswFilter.a(362) + text.Substring(position - 2, 2) + DB.vswFilter.a(363) + text.Substring(position + 1);
                        }
                    }
                    else if (char.IsWhiteSpace(text, position - 2))
                    {
                        if (char.IsDigit(text, position - 1) && (char.IsDigit(text, position + 1) & char.IsDigit(text, position + 2)))
                        {
                            text = text.Substring(0, position - 2) + DB.vswFilter.a(364) + text.Substring(position - 1, 1) + DB.vswFilter.a(363) + text.Substring(position + 1);
                        }
                    }
                }

                position = p_search.IndexOf(DB.vswFilter.a(360), position + 1);
            }

            return text.Replace(DB.vswFilter.a(365), "");

        }

        private bool ConvertDateBound(ref string p_column, ref string p_operator, ref string p_value)
        {
            char prefix = '\0';

            // A value shorter than two characters, including an untyped empty bound, or equal to
            // a(316) becomes MinDate through FormatDateTime, and the call succeeds.
            if (p_value.Length < 2 || p_value == DB.vswFilter.a(316))
            {
                p_value = FormatDateTime(m_minDate);
                return true;
            }

            // The uppercased first character decides between an absolute date and a prefix letter.
            prefix = p_value.ToUpper()[0];

            // Other engines never read prefixes; the value goes straight to ConvertDate.
            if (m_engine != eVswFilterEngine.SQLServer)
            {
                return ConvertDate(ref p_operator, ref p_value);
            }

            // A digit-leading value is absolute unless a prefix is already set and the value has
            // fewer than five characters; it is then an offset in that prefix's unit. For example,
            // after "M-2", a later "3" means three months from today.
            if (char.IsDigit(prefix))
            {
                if (m_datePrefix == '\0')
                {
                    return ConvertDate(ref p_operator, ref p_value);
                }

                if (p_value.Length < 5)
                    return ConvertRelativeDate(ref p_column, ref p_operator, ref p_value);

                return ConvertDate(ref p_operator, ref p_value);
            }

            // A letter must match the one stored earlier in the term, or the bound fails. The
            // first letter is stored and removed, and the rest is read as an offset, so "M-2"
            // means two months before today.
            if (m_datePrefix != '\0')
            {
                if (m_datePrefix != prefix)
                    return false;
            }
            else
            {
                m_datePrefix = prefix;
            }

            p_value = p_value.Substring(1);

            return ConvertRelativeDate(ref p_column, ref p_operator, ref p_value);

        }

        /// <summary>
        /// A bound given relative to today, in the unit of the date prefix typed before it (A/Y years,
        /// M months, S/W weeks, days otherwise), becomes that date.
        /// </summary>
        private bool ConvertRelativeDate(ref string p_column, ref string p_operator, ref string p_value)
        {
            int offset;
            // The text after the prefix must be a whole integer, so "M1.5" fails.
            if (!int.TryParse(p_value, out offset))
                return false;

            DateTime date;
            // With 'S' and offset -2, the date is 7 × -2 = 14 days before today.
            switch (m_datePrefix)
            {
                case 'A':
                case 'Y':
                    date = DateTime.Today.AddYears(offset);
                    break;
                case 'M':
                    date = DateTime.Today.AddMonths(offset);
                    break;
                case 'S':
                case 'W':
                    date = DateTime.Today.AddDays(7 * offset);
                    break;
                default:
                    date = DateTime.Today.AddDays(offset);
                    break;
            }

            // The date is written in the current culture's short form and parsed again by
            // ConvertDate, which applies the operator adjustment and the formatting.
            p_value = date.ToShortDateString();
            return ConvertDate(ref p_operator, ref p_value);
        }

        private bool ConvertDate(ref string p_operator, ref string p_value)
        {
            bool nextDay;
            DateTime date = new DateTime();

            nextDay = false;

            // When the operator is a(317) or a(321) and the value lacks a(319) or a(322), the
            // operator is swapped for a(320) or a(323) and the date is moved one day forward.
            if ((p_operator == DB.vswFilter.a(317)))
            {
                if ((p_value.IndexOf(DB.vswFilter.a(319)) == -1))
                {
                    nextDay = true;
                    p_operator = DB.vswFilter.a(320);
                }
            }

            if ((p_operator == DB.vswFilter.a(321)) && (p_value.IndexOf(DB.vswFilter.a(322)) == -1))
            {
                nextDay = true;
                p_operator = DB.vswFilter.a(323);
            }

            // Three text replacements run before DateHelper.IsDate checks the value.
            // DateTime.Parse then reads it with the current culture.
            p_value = p_value.Replace(DB.vswFilter.a(324), DB.vswFilter.a(325)).Replace(DB.vswFilter.a(326), DB.vswFilter.a(327)).Replace(DB.vswFilter.a(328), DB.vswFilter.a(329));

            if ((DateHelper.IsDate(p_value)))
            {

                date = DateTime.Parse(p_value);
                if (nextDay)
                    date = date.AddDays(1);

                // A value at midnight is written with FormatDate, and one with a time of day with
                // FormatDateTime.
                if ((date.Date != date))
                {
                    p_value = FormatDateTime(date);
                }
                else
                {
                    p_value = FormatDate(date);
                }


                return true;

            }

            // On failure the operator may already have been swapped. GetSimpleCondition then turns
            // the whole term into its failure value.
            return false;


        }

        private string ConvertColumn(string p_column)
        {
            string column = null;

            // Only Integer and Decimal/Pourcent columns are wrapped, with one pair of texts for
            // the engine enum's default value and another for SQL Server. Any other engine or type
            // is returned unchanged.
            if (m_engine == default(eVswFilterEngine))
            {
                switch (m_dataType)
                {
                    case eVswDataType.Integer:
                        column = DB.vswFilter.a(334) + p_column + DB.vswFilter.a(335);
                        break;
                    case eVswDataType.Decimal:
                    case eVswDataType.Pourcent:
                        column = DB.vswFilter.a(336) + p_column + DB.vswFilter.a(337);
                        break;
                    default:
                        column = p_column;
                        break;
                }
            }
            else if (m_engine == eVswFilterEngine.SQLServer)
            {
                switch (m_dataType)
                {
                    case eVswDataType.Integer:
                        column = DB.vswFilter.a(330) + p_column + DB.vswFilter.a(331);
                        break;
                    case eVswDataType.Decimal:
                    case eVswDataType.Pourcent:
                        column = DB.vswFilter.a(332) + p_column + DB.vswFilter.a(333);
                        break;
                    default:
                        column = p_column;
                        break;
                }
            }
            else
            {
                column = p_column;
            }

            return column;
        }


        #region " private functions "

        private bool ConvertTimeSpan(ref string p_value)
        {
            int days = 0;
            int hours = 0;
            int minutes = 0;

            // The pattern is matched case-insensitively. Named groups a(342), a(343) and a(344)
            // are read as days, hours and minutes through NumericHelper.Val, so one day, two hours
            // and thirty minutes give 1440 + 120 + 30 = 1590.
            Regex regex = new Regex(DB.vswFilter.a(341), RegexOptions.IgnoreCase);
            Match match = regex.Match(p_value);

            days = Convert.ToInt32(NumericHelper.Val(match.Groups[DB.vswFilter.a(342)].Value));
            hours = Convert.ToInt32(NumericHelper.Val(match.Groups[DB.vswFilter.a(343)].Value));
            minutes = Convert.ToInt32(NumericHelper.Val(match.Groups[DB.vswFilter.a(344)].Value));

            p_value = (days * 1440 + hours * 60 + minutes).ToString();

            // Always returns true, and the callers ignore the result.
            return true;
        }
        #endregion

    }
}
