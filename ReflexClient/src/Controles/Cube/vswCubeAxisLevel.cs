/*
 * Holds the settings and computed sizes of one level of a cube axis: its field and display names,
 * sort criteria, filter flags, style and optional sub-levels that split labels over several lines.
 * The constructor copies the owning cube's font into the style, then clears the sort and the
 * sizes. Layout code sets NbLines or the sub-level line counts, then calls ComputeHeight, which
 * turns line counts into heights with the cube's text metrics. AppendSortString adds this level's
 * part to a shared sort expression, and Serialize writes the level's state as text lines tagged by
 * dimension.
 */
using ReflexCube;
using System;
using System.Collections.Generic;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCubeAxisLevel
    {
        private vswCube cube;
        private Common.eCubeDimension dimension;
        private int index;
        private string fieldName = "", displayFieldName = "", longName = "";
        private Common.eCubeTitleDisplay titleDisplay = Common.eCubeTitleDisplay.DisplayNameOnly;
        private string sortDataColumnKey = "";
        /// <summary>
        /// Three sort slots; the SortValue and SortKey setters only accept arrays of this same
        /// length, so the code can always index 0 to 2.
        /// </summary>
        private string[] sortValue = new string[3];
        private vswCubeKey[] sortKey = new vswCubeKey[3];
        private vswCubeKey performanceKey = new vswCubeKey();
        private vswCubeStyle style = new vswCubeStyle();
        private bool isFilterable = false;
        private bool isFiltered = false;
        /// <summary>
        /// Starts true, but the constructor calls ResetSort, which sets it to false, so a new level
        /// sorts ascending.
        /// </summary>
        private bool descendingSort = true;
        private int height = 0;
        private int width = 0;
        private List<vswCubeKey> requiredKeys = new List<vswCubeKey>();
        private bool isScoreGroup = true;
        private bool alternateColorSwitch = false;
        private int nbLines = 0;
        private int topRows = 0;
        private bool splitOtherKeys = false;
        /// <summary>
        /// Kept apart from subLevels.Count: SetLevelMode fills the list without touching this
        /// count, and ComputeHeight and Serialize test this count before reading the list.
        /// </summary>
        private int nbSubLevels = 0;
        private List<VSCubeAxisSubLevel> subLevels = new List<VSCubeAxisSubLevel>();

        public vswCubeAxisLevel(vswCube p_Cube, Common.eCubeDimension p_Dimension, int p_Index)
        {
            cube = p_Cube;

            dimension = p_Dimension;
            index = p_Index;
            style.FontSize = cube.FontSize;
            style.Typeface = cube.Typeface;
            // ResetSort runs first; Reset then clears the sizes, and its sub-level loop does
            // nothing here because the list is still empty.
            ResetSort();
            Reset();
        }

        public int NbLines
        {
            get
            {
                return nbLines;
            }
            set
            {
                nbLines = value;
            }

        }

        public int Index
        {
            get { return index; }
        }

        public string FieldName
        {
            get { return fieldName; }
            set { fieldName = value; }
        }

        public string DisplayFieldName
        {
            get { return displayFieldName; }
            set { displayFieldName = value.Trim(); }
        }

        public string LongName
        {
            get { return longName; }
            set { longName = value; }
        }

        public  Common.eCubeTitleDisplay TitleDisplay
        {
            get { return titleDisplay; }
            set { titleDisplay = value; }
        }

        public string SortDataColumnKey
        {
            get { return sortDataColumnKey; }
            set { sortDataColumnKey = value; }
        }

        public string[] SortValue
        {
            get { return sortValue; }
            // An array of any other length is silently ignored; Clone stores a copy of the array,
            // so later changes to the caller's array do not reach this level, while the getter
            // hands out the internal array itself.
            set { if (value.Length == sortValue.Length) { sortValue = (string[])value.Clone(); } }
        }

        public vswCubeKey[] SortKey
        {
            get { return sortKey; }
            set { if (value.Length == sortKey.Length) { sortKey = (vswCubeKey[])value.Clone(); } }
        }

        internal vswCubeKey PerformanceKey
        {
            get { return performanceKey; }
            set { performanceKey = value; }
        }

        public bool DescendingSort
        {
            get { return descendingSort; }
            set { descendingSort = value; }
        }

        public bool IsFilterable
        {
            get { return isFilterable; }
            set { isFilterable = value; }
        }

        public bool IsFiltered
        {
            get { return isFiltered; }
            set { isFiltered = value; }
        }

        public bool IsMeasure
        {
            // Lower-casing makes the test case-insensitive, but the marker must match the whole
            // field name.
            get { return (fieldName.ToLower() == "##measure##"); }
        }

        public bool AlternateColorSwitch
        {
            get { return alternateColorSwitch; }
            set { alternateColorSwitch = value; }
        }

        public vswCubeStyle Style
        {
            get { return style; }
            set { style = value; }
        }

        public int Width
        {
            get { return width; }
            set { width = value; }
        }

        public int Height
        {
            get { return height; }
            set { height = value; }
        }


        public List<vswCubeKey> RequiredKeys
        {
            get { return requiredKeys; }
            set { requiredKeys = value; }
        }

        public bool IsScoreGroup
        {
            get { return isScoreGroup; }
            set { isScoreGroup = value; }
        }

        public int TopRows
        {
            get { return topRows; }
            set { topRows = value; }
        }

        public bool SplitOtherKeys
        {
            get { return splitOtherKeys; }
            set { splitOtherKeys = value; }
        }

        public int NbSubLevels
        {
            get { return nbSubLevels; }
            set { nbSubLevels = value; }
        }

        public List<VSCubeAxisSubLevel> SubLevel
        {
            get { return subLevels; }
            set { subLevels = value; }
        }

        internal void ResetSort()
        {
            sortDataColumnKey = "";
            // Fills all three slots with empty values rather than nulls, so Serialize and
            // GetSortKeyCode can read every slot without a null check.
            for (int idx = 0; idx <= 2; idx++)
            {
                sortValue[idx] = "";
                sortKey[idx] = new vswCubeKey();
            }
            descendingSort = false;

            // Assigns a new list instead of clearing the old one, so a list a caller still holds
            // keeps its keys but is no longer used by this level.
            RequiredKeys = new List<vswCubeKey>();
        }


        /// <summary>Découpe le niveau en p_NbSubLevels sous-niveaux (libellés sur plusieurs lignes).</summary>
        internal void SetLevelMode(int p_NbSubLevels)
        {
            // Builds p_NbSubLevels fresh sub-levels numbered 0 to p_NbSubLevels - 1 and drops any
            // previous ones.
            subLevels = new List<VSCubeAxisSubLevel>();
            for (int i = 0; i < p_NbSubLevels; i++)
                subLevels.Add(new VSCubeAxisSubLevel(i));
        }

        /// <summary>Remet à zéro les tailles du niveau et de ses sous-niveaux.</summary>
        internal void Reset()
        {
            width = 0;
            height = 0;
            nbLines = 0;
            foreach (VSCubeAxisSubLevel subLevel in subLevels)
            {
                subLevel.Height = 0;
                subLevel.NbLines = 0;
            }
        }

        /// <summary>
        /// Turns line counts into the level height: the sum of the heights of sub-levels that have
        /// lines, or the height of nbLines lines, each padded by 4, with the cube's cell height as
        /// the fallback.
        /// </summary>
        internal void ComputeHeight()
        {
            height = 0;
            if (nbSubLevels > 0)
            {
                foreach (VSCubeAxisSubLevel subLevel in subLevels)
                {
                    subLevel.Height = vswCube.GetTextHeight(subLevel.NbLines, Style.Typeface, Style.FontSize);

                    // Every sub-level gets the 4 padding, even one with zero lines, but only
                    // sub-levels with lines add to the total; with line counts 2 and 0, only the
                    // first one's height counts.
                    subLevel.Height = subLevel.Height + 4;

                    if (subLevel.NbLines > 0)
                        height += subLevel.Height;
                }
            }
            else if (nbLines > 0)
            {
                height = vswCube.GetTextHeight(nbLines, Style.Typeface, Style.FontSize);
                height = height + 4;
            }

            // Covers a level with no lines at all, so it never ends up with zero height.
            if (height == 0)
            {
                height = cube.CellHeight;
            }
        }

        /// <summary>
        /// Adds this level's criterion to a sort string shared across levels, with "^" between
        /// levels and a trailing "," meaning descending.
        /// </summary>
        internal void AppendSortString(ref string sortString)
        {
            if (sortString.Length > 0)
            {
                sortString += "^";
            }

            // A data column key takes precedence over the field names; for example, an empty
            // string with key "K1" and descending gives "K1,".
            if (sortDataColumnKey.Length > 0)
            {
                sortString += sortDataColumnKey;
                if (descendingSort) sortString += ",";
                return;
            }

            // The display name is used only when the title shows it and the field does not start
            // with the measure marker; the prefix test here is looser than the one in IsMeasure.
            if (displayFieldName.Length > 0 && (titleDisplay == Common.eCubeTitleDisplay.DisplayNameOnly || titleDisplay == Common.eCubeTitleDisplay.DisplayNameAndFiedName) && !(fieldName.ToLower().StartsWith("##measure#")))
            {
                sortString = sortString + displayFieldName;
                
                if (descendingSort)
                {
                    sortString = sortString + ",";
                }
                // The display name is followed by "^" and the field name, so in this case two
                // entries go into the string; with display "Name", field "F" and ascending order,
                // "" becomes "Name^F".
                sortString = sortString + "^" + fieldName;
            }
            else
            {
                sortString = sortString + fieldName;
            }

            // Runs for both the display-name and field-only branches; with field "F", no display
            // name and descending, "" becomes "F,".
            if (descendingSort)
            {
                sortString = sortString + ",";
            }
        }

        /// <summary>
        /// Returns the codes of the three sort keys in slot order.
        /// </summary>
        public string[] GetSortKeyCode()
        {
            return new string[] { sortKey[0].Code, sortKey[1].Code, sortKey[2].Code };
        }

        /// <summary>
        /// Column levels write two lines, "CS:" with the three sort values and "CK:" with the three
        /// sort key codes, both prefixed by the index. Every other dimension writes a single "CL:"
        /// line with the index and the line count.
        /// </summary>
        internal string Serialize()
        {
            string result = "";

            switch (dimension)
            {
                case Common.eCubeDimension.Column:
                    result = result + "CS:";
                    result = result + index.ToString() + ",";
                    result = result + sortValue[0] + "|" + sortValue[1] + "|" + sortValue[2] + Environment.NewLine;

                    result = result + "CK:";
                    result = result + index.ToString() + ",";
                    result = result + sortKey[0].Code + "|" + sortKey[1].Code + "|" + sortKey[2].Code + Environment.NewLine;
                    return result;
            }
            result = result + "CL:";
            result = result + index.ToString() + ",";
            result = result + nbLines.ToString();
            if (nbSubLevels > 0)
            {
                result += ",";
                for (int idx = 0; idx < nbSubLevels; idx++)
                {
                    // Each sub-level adds "idx,lines;"; with index 1, nbLines 2 and sub-level
                    // counts 1 and 3 the line reads "CL:1,2,0,1;1,3;,".
                    result = result + idx.ToString() + "," + subLevels[idx].NbLines.ToString() + ";";
                }
                result += ",";
            }
            result += Environment.NewLine;
            return result;
        }
    }
}
