/*
 * Manages one axis of a cube report grid, rows or columns, as an ordered list of headers that each
 * carry three level groups (indexes 0 to 2), beside the level definitions held in Level. Headers
 * are appended through the AddHeader and AddMeasure variants. These set each group's Span (how
 * many headers a box covers, 0 when covered) and Span_AcrossLevels (how many levels a cell
 * covers), and grow the parent box owners. Recalculation passes then rework those spans in place:
 * hidden headers hand their boxes on, labels with several segments are split over levels and
 * sublevels, and line counts, widths and layout are derived from the result. Query methods read
 * the same list to give labels and headers for graphs, lookups by key or position, and an export
 * matrix, while the required-key methods add missing key combinations as rows to the cube's
 * DataTable.
 */
using ReflexCube;
using System;
using System.Data;
using System.Windows;
using System.Collections.Generic;
using System.Collections;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    public partial class vswCubeAxis
    {
        #region "Membres"

        private vswCube m_Cube = null; // Cube de rappel
        private List<vswCubeHeader> m_Headers = null; // Ligne/colonnes du rapport
        /// <summary>
        /// Code throughout indexes levels 0 to 2, and loops such as RedimColonnes and ComputeLayout
        /// read three entries; with fewer levels only the entries from FirstLevelndex upward hold
        /// fields.
        /// </summary>
        private vswCubeAxisLevel[] m_Level; // Définition des niveaux de l'axe

        private eCubeDimension m_Dimension;
        private int m_X = 0;
        private int m_Y = 0;
        private int m_VisibleCount = 0; // Nombre de lignes visibles sur le rapport 
        private int m_MaxCount = 0;
        /// <summary>
        /// Most branches test this for 1, 2 or 3; zero makes Complete_CubeTable stop at once.
        /// </summary>
        private int m_NbLevels = 0;
        private int m_Width = 0;
        private int m_Height = 0;

        private string m_ReportFieldName;
        private int m_ReportSumFirstIndex; // index de ligne sommatoire
        /// <summary>
        /// Position in m_Headers of the header registered by AddHeader as ranking column, top row
        /// or other row; -1 until such a header is added. The ranking column is left out of the
        /// visible data column keys, and the other row is let through the label and header lists
        /// unless the caller ignores it.
        /// </summary>
        private int m_RankingColumnIndex;
        private int m_TopRowIndex;
        private int m_OtherRowIndex;

        private bool m_OtherRowVisible = false;
        public bool OtherRowVisible
        {
            get { return m_OtherRowVisible; }
            set { m_OtherRowVisible = value; }
        }

        /// <summary>
        /// Two slots, both empty at start, reached through HeaderBoxes.
        /// </summary>
        private vswCubeHeaderBox[] m_HeaderBoxes = new vswCubeHeaderBox[2] {null,null};

        private int[] m_Highlight_IndexMinMax = new int[2];
        internal vswCubeHeaderBox[] HeaderBoxes
        {
            get { return m_HeaderBoxes; }
            set { m_HeaderBoxes = value; }
        }
        internal int[] Highlight_IndexMinMax
        {
            get { return m_Highlight_IndexMinMax; }
            set { m_Highlight_IndexMinMax = value; }
        }
        #endregion

        #region "Constructeur"
        // ----------------------------------------
        internal vswCubeAxis(vswCube p_VswCube, eCubeDimension p_AxisType)
        // ----------------------------------------
        {
            // Starts with no headers and an empty level array, so LastLevel and the level-indexed
            // methods need Level to be assigned first. The special row indexes start at -1, so no
            // header matches them until AddHeader registers one.
            m_Cube = p_VswCube;
            m_Dimension = p_AxisType;
            m_Headers = new List<vswCubeHeader>();
            m_Level = new vswCubeAxisLevel[0];
            m_NbLevels = 0;
            m_X = 0;
            m_Y = 0;
            m_Height = 0;
            m_Width = 0;
            m_VisibleCount = 0;
            m_MaxCount = 0;
            m_ReportSumFirstIndex = -1;
            m_TopRowIndex = -1;
            m_OtherRowIndex = -1;
            m_RankingColumnIndex = -1;
            m_OtherRowVisible = true;

            if (p_AxisType == eCubeDimension.Axis_COLUMN)
                m_ReportFieldName = "";
            else
                m_ReportFieldName = "";
        }
        #endregion

        #region "Propriétés"
        // ----------------------------------------
        public vswCubeHeader this[int i]
        // ----------------------------------------
        {
            get { return m_Headers[i]; }
        }
        // ----------------------------------------
        public List<vswCubeHeader> Headers
        // ----------------------------------------
        {
            get { return m_Headers; }
        }
        // ----------------------------------------
        public int Count
        // ----------------------------------------
        {
            get { return m_Headers.Count; }
        }
        // ----------------------------------------
        public int FirstLevelndex
        // ----------------------------------------
        {
            // Levels fill the array from the bottom: with NbLevels 3 the first used level is 0,
            // with 2 it is 1, and with 1 only level 2 is used. The range checks in GetLabelList,
            // GetNumerateur and GetHeaderList start here.
            get { return 3 - m_NbLevels; }
        }
        // ----------------------------------------
        public vswCube Cube
        // ----------------------------------------
        {
            get { return m_Cube; }
        }
        // ----------------------------------------
        public eCubeDimension Dimension
        // ----------------------------------------
        {
            get { return m_Dimension; }
        }
        // ----------------------------------------
        public string ReportFieldName
        // ----------------------------------------
        {
            get { return m_ReportFieldName; }
        }

        // ----------------------------------------
        public int ReportSumFirstIndex // Index de la ligne sommatoire
        // ----------------------------------------
        {
            get { return m_ReportSumFirstIndex; }
        }
        public int RankingColumnIndex
        {
            get { return m_RankingColumnIndex; }
        }
        public int TopRowIndex
        {
            get
            {
                return m_TopRowIndex;
            }
        }
        public int OtherRowIndex
        {
            get
            {
                return m_OtherRowIndex;
            }
        }

        // ----------------------------------------
        public vswCubeAxisLevel[] Level
        // ----------------------------------------
        {
            get { return m_Level; }
            set { m_Level = value; }
        }
        // ----------------------------------------
        public vswCubeAxisLevel LastLevel
        // ----------------------------------------
        {
            // Last element of the level array; this throws IndexOutOfRangeException while the
            // array is empty, as it is after construction.
            get { return m_Level[m_Level.Length - 1]; }
            set { m_Level[m_Level.Length - 1] = value; }
        }
        // ----------------------------------------
        public int NbLevels // Nombre de champs requis à l'origine
        // ----------------------------------------
        {
            get { return m_NbLevels; }
            set { m_NbLevels = value; }
        }
        // ----------------------------------------
        public int NbLevels_AndSubLevels // Nombre réel de colonnes
        // ----------------------------------------
        {
            get 
            {
                // Each level split into sublevels adds NbSubLevels - 1 rows to the level count;
                // levels with zero sublevels add none. Example: three levels with level 2 split
                // into 3 sublevels give 3 + 2 = 5, the row count of the export matrix.
                int vNbLevel_AndSubLevels = m_NbLevels;

                for (int l = 0; l <= (Level.GetUpperBound(0)); l++)
                {
                    if (Level[l].NbSubLevels > 0)
                        vNbLevel_AndSubLevels += Level[l].NbSubLevels - 1;
                }
                return vNbLevel_AndSubLevels;
            }
        }

        // ----------------------------------------
        public int X
        // ----------------------------------------
        {
            get { return m_X; }
            set { m_X = value; }
        }
        // ----------------------------------------
        public int Y
        // ----------------------------------------
        {
            get { return m_Y; }
            set { m_Y = value; }
        }
        // ----------------------------------------
        public int Height
        // ----------------------------------------
        {
            get { return m_Height; }
        }
        // ----------------------------------------
        public int Width
        // ----------------------------------------
        {
            get { return m_Width; }
        }
        // ----------------------------------------
        public int VisibleCount
        // ----------------------------------------
        {
            get { return m_VisibleCount; }
            set { m_VisibleCount = value; }
        }
        // ----------------------------------------
        public int MaxCount
        // ----------------------------------------
        {
            get { return m_MaxCount; }
            set { m_MaxCount = value; }
        }
        #endregion

        #region "Methodes"
        // ----------------------------------------
        public List<string> Get_Visible_DataColumnKey_List()
        // ----------------------------------------
        {
            // Keys come in header order from visible headers only, skipping the ranking column's
            // position.
            List<string> outList = new List<string>();
            for (int i = 0; i <= (m_Headers.Count - 1); i++)
            {
                if (m_Headers[i].Visible && i != m_RankingColumnIndex)
                    outList.Add(m_Headers[i].GetDataColumnKey());
            }
            return outList;
        }
        /// <summary>
        /// Retourne la liste de libellés pour les chefs de pages de grille
        /// </summary>
        /// <returns></returns>
        // ----------------------------------------
        public string[] GetLabelList(int p_LevelIndex, List<string> p_MeasureList, bool p_IgnorerAutres)
        // ----------------------------------------
        {
            // Ungrouped variant: runs the four-argument version with grouping off and flattens its
            // items to their labels.
            return GetLabelList(p_LevelIndex, p_MeasureList, p_IgnorerAutres, false).ToLabelArray();
        }
        // ----------------------------------------
        public VSCubeItemList GetLabelList(int p_LevelIndex, List<string> p_MeasureList, bool p_IgnorerAutres, bool p_Grouper)
        // ----------------------------------------
        {
            bool flag_Sum_forcée = false;

            // Levels below FirstLevelndex or past the level array are rejected with a message box
            // and an empty list.
            if (p_LevelIndex < FirstLevelndex || p_LevelIndex > m_Level.GetUpperBound(0))
            {
                System.Windows.MessageBox.Show("Error: p_LevelIndex >this.LastLevel !!" + p_LevelIndex.ToString());
                return new VSCubeItemList();
            }

            // The isolated measure path is taken only when level 2 is asked for, there are at
            // least two levels, level 2 does not hold measures, and the visible headers share a
            // single key on every level up to 1. In that case only the report total columns of
            // each measure are listed.
            if (p_LevelIndex == 2 && this.m_NbLevels > 1 && !this.m_Level[2].IsMeasure
                && !Exists_Several_Keys_OnLevel(1))
                flag_Sum_forcée = true;

            if (flag_Sum_forcée)
                return GetLabelList_Mesures_Isolees(p_LevelIndex, p_MeasureList, p_IgnorerAutres);
            else
                return GetLabelList_Standard(p_LevelIndex, p_MeasureList, p_IgnorerAutres, p_Grouper);
            
        }
        // ----------------------------------------
        /// <summary>
        /// Vrai si les entêtes visibles (hors calculs, sauf la ligne « autres ») portent plusieurs clés
        /// sur un des niveaux jusqu'à p_Level
        /// </summary>
        public bool Exists_Several_Keys_OnLevel(int p_Level)
        // ----------------------------------------
        {
            if (p_Level < FirstLevelndex || p_Level > 2)
                return false;

            // Each level is scanned separately: the first eligible header sets the reference code,
            // and any later eligible header with another code proves several keys. Hidden headers
            // and calculation headers are skipped, except the other row. Example: with
            // FirstLevelndex 1 and level 1 codes A, A, B on eligible headers, a call with 1
            // returns true at the third header.
            for (int l = FirstLevelndex; l <= p_Level; l++)
            {
                vswCubeKey vKey = null;
                for (int h = 0; h < m_Headers.Count; h++)
                {
                    if (!m_Headers[h].Visible || (m_Headers[h].IsCalc && h != m_OtherRowIndex))
                        continue;
                    if (vKey == null)
                        vKey = m_Headers[h].Group[l].Key;
                    else if (m_Headers[h].Group[l].Key.Code != vKey.Code)
                        return true;
                }
            }
            return false;
        }
        // ----------------------------------------
        /// <summary>
        /// Index des entêtes visibles (hors classement) du premier groupe de clés du niveau, que les
        /// calculs à dupliquer reproduisent
        /// </summary>
        internal List<int> Get_HeaderIndexList_ToDuplicate(int p_Level)
        // ----------------------------------------
        {
            // Collects the run of visible, non-ranking headers whose key at p_Level equals the
            // first non-empty code met, and stops at the first header with another code. Headers
            // with an empty code at that level are skipped without ending the run. Example: codes
            // X, empty, X, Y, X at positions 0 to 4 give [0, 2].
            string vGroupCode = "";
            List<int> vList = new List<int>();

            for (int h = 0; h < m_Headers.Count; h++)
            {
                if (!m_Headers[h].Visible || m_Headers[h].IsRanking)
                    continue;
                vswCubeKey vKey = m_Headers[h].Group[p_Level].Key;
                if (vKey.Code == "")
                    continue;
                if (vGroupCode.Length == 0)
                    vGroupCode = vKey.Code;
                if (vKey.Code != vGroupCode)
                    break;
                vList.Add(h);
            }
            return vList;
        }
        // ----------------------------------------
        public VSCubeItemList GetLabelList_Mesures_Isolees(int p_LastLevelIndex, List<string> p_MeasureList, bool p_IgnorerAutres)
        // ----------------------------------------
        {
            Dictionary<string, string> vNumerateurs;
            VSCubeItemList vList = new VSCubeItemList();
            VSCubeItem vItem;

            // One entry per measure of p_MeasureList, built by GetNumerateurs; only the keys are
            // used here, matched against each header's measure name.
            vNumerateurs = GetNumerateurs(p_LastLevelIndex, p_MeasureList);

            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (m_Headers[h].Visible)
                {
                    // Calc headers must be visible in the graph to pass. After that, only level
                    // calc headers flagged as report totals whose measure matches produce an item,
                    // so plain headers passing this test add nothing.
                    if (!m_Headers[h].IsCalc || m_Headers[h].Calc.IsVisibleInGraph)
                    {                       
                        foreach (KeyValuePair<string, string> vNum in vNumerateurs)
                        {
                            if (m_Headers[h].IsLevelCalc)
                            {
                                if (m_Headers[h].Calc.IsReportTotal)
                                {
                                    if (m_Headers[h].MeasureCubeName == vNum.Key)
                                    {
                                        vItem = new VSCubeItem();
                                        // The text is the cube's condensed measure name, and the
                                        // code is the header's key on the requested level.
                                        vItem.Text = m_Cube.GetCondensedMeasureName(vNum.Key);
                                        vItem.Code = m_Headers[h].Group[p_LastLevelIndex].Key.Code;
                                        vList.Items.Add(vItem);
                                    }
                                }
                            }
                        }
                    }

                }
            }
            return vList;
        }
        // ----------------------------------------
        public VSCubeItemList GetLabelList_Standard(int p_LastLevelIndex, List<string> p_MeasureList, bool p_IgnorerAutres, bool p_Grouper)
        // ----------------------------------------
        {
            VSCubeItemList vList = new VSCubeItemList();

            VSCubeItem vItem;
            vswCubeHeaderGroup vHeaderGroup;

            int vbi_firstLevel;

            int vIndexSumForced = -1; // Pour la colonne "Autres" du rapport

            Dictionary<string, string> vNumerateurs;

            // Unless the caller ignores it, the other row passes the filters below even when it is
            // a level calc or its key does not match.
            if (!p_IgnorerAutres)
                vIndexSumForced = m_OtherRowIndex;

            // Grouping needs at least two levels. Labels then start one level below the first, and
            // that first level's key becomes the item's group. With a single level, grouping is
            // switched off.
            if (p_Grouper && FirstLevelndex < 2)
            {
                vbi_firstLevel = FirstLevelndex + 1;
            }
            else
            {
                vbi_firstLevel = FirstLevelndex;
                p_Grouper = false;
            }


            vNumerateurs = GetNumerateurs(p_LastLevelIndex, p_MeasureList);
            bool vflag_motd ;
            // Set when labels span more than one level and a single measure is asked for; it is
            // passed on to GetLabelFromGroup.
            vflag_motd = (vbi_firstLevel < p_LastLevelIndex && p_MeasureList.Count == 1);

            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (m_Headers[h].Visible && (!m_Headers[h].IsCalc || m_Headers[h].Calc.IsVisibleInGraph))
                {
                    foreach (KeyValuePair<string, string> vNum in vNumerateurs)
                    {
                        bool vflag_Ajouter = false;

                        // GetNumerateur gives an empty value when the requested level is the last
                        // one or no total exists at the next level. In that case every header that
                        // is not a level calc is taken, and on the measure axis the header's
                        // measure must also match the key.
                        if (vNum.Value.Length == 0)
                        {
                            if (!m_Headers[h].IsLevelCalc || h == vIndexSumForced)
                            {
                                if (m_Dimension == m_Cube.MeasureDimension)
                                {
                                    if (m_Headers[h].MeasureCubeName == vNum.Key)
                                        vflag_Ajouter = true;
                                }
                                else
                                    vflag_Ajouter = true;
                            }
                        }
                        else if (m_Headers[h].Group[(p_LastLevelIndex + 1)].Key.Code == vNum.Value || h == vIndexSumForced)
                        {
                            // Otherwise only headers whose key one level below equals the total's
                            // key are listed, plus the other row. Example: for level 1 with a
                            // level 2 total keyed T, only headers whose Group[2] code is T pass.
                            // On the measure axis the measure name must also match.
                            if (m_Dimension == m_Cube.MeasureDimension)
                            {
                                if (m_Headers[h].MeasureCubeName == vNum.Key)
                                    vflag_Ajouter = true;
                            }
                            else
                                vflag_Ajouter = true;
                        }

                        if (vflag_Ajouter)
                        {
                            vItem = new VSCubeItem();
                            // Labels run from vbi_firstLevel to the requested level; the code is
                            // the header's key on the requested level.
                            vItem.Labels = m_Headers[h].GetLabelFromGroup(vbi_firstLevel, p_LastLevelIndex, vflag_motd);
                            vItem.Code = m_Headers[h].Group[p_LastLevelIndex].Key.Code;
                            vList.Items.Add(vItem);

                            if (p_Grouper)
                            {
                                // AddGroup is called for every added item, each time with the
                                // level key code and label of the item's first level.
                                vHeaderGroup = m_Headers[h].Group[FirstLevelndex];
                                vItem.Code_Group = vHeaderGroup.Key.Code;
                                vList.AddGroup(vHeaderGroup.Key.Code, vHeaderGroup.Key.GetLabel());
                            }
                        }
                    }
                }
            } // For 

            // Item texts are built only once all items are in, over the same level range as the
            // labels.
            vList.BuildText(vbi_firstLevel, p_LastLevelIndex);
            return vList;
        }
        // ----------------------------------------
        internal int AddHeader(vswCubeHeader p_Header, bool p_ReCalcRow)
        // ----------------------------------------
        {
            // Header opening a new box on level 0. A recalc row keeps a single level 0 cell
            // stretching over all three levels and covers levels 1 and 2; otherwise each level
            // gets its own one-level cell.
            p_Header[0].Span = 1;
            if (p_ReCalcRow)
            {
                p_Header[1].Span = 0;
                p_Header[2].Span = 0;
                p_Header[0].Span_AcrossLevels = 3;
                p_Header[1].Span_AcrossLevels = 0;
                p_Header[2].Span_AcrossLevels = 0;
            }
            else
            {
                p_Header[1].Span = 1;
                p_Header[2].Span = 1;
                p_Header[0].Span_AcrossLevels = 1;
                p_Header[1].Span_AcrossLevels = 1;
                p_Header[2].Span_AcrossLevels = 1;
            }
            return AddHeader(p_Header);
        }

        // ----------------------------------------
        internal int AddHeader(vswCubeHeader p_Header, int p_Level0HeaderIndex, bool p_ReCalcRow)
        // ----------------------------------------
        {
            // Header under an existing level 0 box. With three levels, the box owner at
            // p_Level0HeaderIndex grows by one, and this header's level 0 cell is covered in every
            // case. A recalc row's level 1 cell then stretches over levels 1 and 2.
            if (m_NbLevels == 3 && p_Level0HeaderIndex > -1)
                m_Headers[p_Level0HeaderIndex].Group[0].Span++;

            p_Header[0].Span = 0;
            p_Header[0].Span_AcrossLevels = 0;
            p_Header[1].Span = 1;

            if (p_ReCalcRow)
            {
                p_Header[2].Span = 0;
                p_Header[1].Span_AcrossLevels = 2;
                p_Header[2].Span_AcrossLevels = 0;
            }
            else
            {
                p_Header[2].Span = 1;
                p_Header[1].Span_AcrossLevels = 1;
                p_Header[2].Span_AcrossLevels = 1;
            }
            return AddHeader(p_Header);
        }
        // ----------------------------------------
        internal int AddHeader_Measure(vswCubeHeader p_Measure, int p_Level0HeaderIndex, int p_Level1HeaderIndex)
        // ----------------------------------------
        {
            // Measure header below both parents: each parent box that exists for the current level
            // count grows by one, and only the level 2 cell is owned by this header. An index of
            // -1 means there is no parent box to grow.
            if (m_NbLevels == 3 && p_Level0HeaderIndex > -1)
                m_Headers[p_Level0HeaderIndex].Group[0].Span++;

            if (m_NbLevels >= 2 && p_Level1HeaderIndex > -1)
                m_Headers[p_Level1HeaderIndex].Group[1].Span++;

            p_Measure[0].Span = 0;
            p_Measure[1].Span = 0;
            p_Measure[2].Span = 1;
            p_Measure[0].Span_AcrossLevels = 0;
            p_Measure[1].Span_AcrossLevels = 0;
            p_Measure[2].Span_AcrossLevels = 1;
            return AddHeader(p_Measure);
        }
        // ----------------------------------------
        internal int AddMeasure2(vswCubeHeader p_Measure2, int p_Level0HeaderIndex)
        // ----------------------------------------
        {
            // With a parent index, the level 0 owner grows whatever NbLevels is, and this header's
            // level 0 cell is covered. Without one, the header owns a level 0 cell spanning levels
            // 0 and 1. Level 1 is always covered here.
            if (p_Level0HeaderIndex > -1)
            {
                m_Headers[p_Level0HeaderIndex].Group[0].Span++;
                p_Measure2.Group[0].Span = 0;
                p_Measure2.Group[0].Span_AcrossLevels = 0;
            }
            else
            {
                p_Measure2.Group[0].Span = 1;
                p_Measure2.Group[0].Span_AcrossLevels = 2;
            }

            p_Measure2.Group[1].Span = 0;
            p_Measure2.Group[1].Span_AcrossLevels = 0;

            p_Measure2.Group[2].Span = 1;
            p_Measure2.Group[2].Span_AcrossLevels = 1;
            return AddHeader(p_Measure2);
        }
        // ----------------------------------------
        internal int AddMeasure(vswCubeHeader p_Measure, int p_Level0HeaderIndex, int p_Level1HeaderIndex)
        // ----------------------------------------
        {
            // Level 0 has three cases. Under a parent with three levels, the parent grows. With
            // three levels and no parent, the header owns a one-level cell. With fewer levels, the
            // cell is left at zero. Level 1 follows the same parent-or-own rule without a level
            // count check.
            if (m_NbLevels == 3 && p_Level0HeaderIndex > -1)
            {
                m_Headers[p_Level0HeaderIndex].Group[0].Span++;
                p_Measure.Group[0].Span = 0;
                p_Measure.Group[0].Span_AcrossLevels = 0;
            }
            else if (m_NbLevels == 3)
            {
                p_Measure.Group[0].Span = 1;
                p_Measure.Group[0].Span_AcrossLevels = 1;
            }
            else
            {
                p_Measure.Group[0].Span = 0;
                p_Measure.Group[0].Span_AcrossLevels = 0;
            }

            if (p_Level1HeaderIndex > -1)
            {
                m_Headers[p_Level1HeaderIndex].Group[1].Span++;
                p_Measure.Group[1].Span = 0;
                p_Measure.Group[1].Span_AcrossLevels = 0;
            }
            else
            {
                p_Measure.Group[1].Span = 1;
                p_Measure.Group[1].Span_AcrossLevels = 1;
            }

            p_Measure.Group[2].Span = 1;
            p_Measure.Group[2].Span_AcrossLevels = 1;
            return AddHeader(p_Measure);
        }
        // ----------------------------------------
        internal int AddHeader(vswCubeHeader p_Header)
        // ----------------------------------------
        {
            // Headers must belong to this axis; any other is refused with -1 and not added.
            if (p_Header.Axis != this)
            {
                System.Windows.MessageBox.Show("");
                return -1;
            }

            int vVisibleIndex;
            // Visible headers are numbered in adding order by post-increment. With two visible
            // headers already added, the next visible one gets index 2 and the count becomes 3.
            // Hidden headers get -1 and leave the count alone.
            if (p_Header.Visible)
                vVisibleIndex = m_VisibleCount++;
            else
                vVisibleIndex = -1;

            // The list position before Add is passed in, so it matches the slot the header takes.
            p_Header.f_SetVisibleIndex(m_Headers.Count, vVisibleIndex);
            m_Headers.Add(p_Header);
            // Row height always comes from the cube; width only when the header has none, marked
            // by -1.
            p_Header.CellHeight = m_Cube.CellHeight;
            if (p_Header.CellWidth == -1)
                p_Header.CellWidth = this.m_Cube.CellWidth;
            if (p_Header.IsCalc)
            {
                // A calc header whose upper-cased UpFieldName equals ReportFieldName registers its
                // position by operator. Only the first =V= header sets the sum index, while later
                // =M=, =A= and =R= headers overwrite earlier ones.
                if (p_Header.Calc.UpFieldName.ToUpper() == m_ReportFieldName)
                {
                    switch (p_Header.Calc.Operat)
                    {
                        case "=V=":
                            if (this.m_ReportSumFirstIndex == -1) this.m_ReportSumFirstIndex = p_Header.Index;
                            break;
                        case "=M=":
                            this.m_TopRowIndex = p_Header.Index;
                            break;
                        case "=A=":
                            this.m_OtherRowIndex = p_Header.Index;
                            break;
                        case "=R=":
                            this.m_RankingColumnIndex = p_Header.Index;
                            break;
                    }
                }
            }
            return p_Header.Index;
        }
        // ----------------------------------------
        internal void ReCalc_VisibleIndex()
        // ----------------------------------------
        {
            int vVisibleIndex;
            // Renumbers visible indexes from zero in list order, for use after headers were shown
            // or hidden; hidden headers get -1.
            m_VisibleCount = 0;
            foreach (vswCubeHeader vHeader in m_Headers)
            {
                if (vHeader.Visible)
                    vVisibleIndex = m_VisibleCount++;
                else
                    vVisibleIndex = -1;
                vHeader.f_SetIndex(vVisibleIndex);
            }
        }
        // ----------------------------------------
        internal vswCubeHeaderBox GetHeaderBox(int p_X, int p_Y)
        // ----------------------------------------
        {
            // Returns the box of the first header, in list order, whose groups contain the point,
            // or null.
            vswCubeHeaderBox vHeaderBox = null;
            foreach (vswCubeHeader vHeader in m_Headers)
            {
                vHeaderBox = vHeader.f_FindBoxInGroups(p_X, p_Y);
                if (vHeaderBox != null)
                    return vHeaderBox;
            }
            return null;
        }
        // ----------------------------------------
        internal vswCubeHeader GetHeaderOnVisibleIndex(int p_Index)
        // ----------------------------------------
        {
            vswCubeHeader headerTrouve = null;
            // Row axes test the position vertically and column axes horizontally. The first header
            // giving an index of 0 or more wins; otherwise the result is null.
            if (this.m_Dimension == eCubeDimension.Axis_ROW)
            {
                foreach (vswCubeHeader header in m_Headers)
                {
                    if (header.f_IsPointVerticallyInThisHeader(p_Index) > -1)
                    {
                        headerTrouve = header;
                        break;
                    }
                }
            }
            else
            {
                foreach (vswCubeHeader header in m_Headers)
                {
                    if (header.f_IsPointHorizontallyInThisHeader(p_Index) > -1)
                    {
                        headerTrouve = header;
                        break;
                    }
                }
            }

            return headerTrouve;
        }
        // ----------------------------------------
        internal vswCubeHeader GetHeaderFromDataColumKey(string p_data_column_key)
        // ----------------------------------------
        {
            // Linear search on each header's data column key; returns the first match or null.
            foreach (vswCubeHeader header in m_Headers)
            {
                if (header.GetDataColumnKey() == p_data_column_key)
                    return header;
            }
            return null;
        }

        // rech du champ dans la grille à partir ses chefs de pages
        // ----------------------------------------
        internal vswCubeHeader GetHeaderFromCdePg(string[] p_CdePg)
        // ----------------------------------------
        {
            // Matches all three level key codes, so p_CdePg needs at least three entries; levels
            // not in use are compared as well.
            foreach (vswCubeHeader header in m_Headers)
            {
                if (header.Group[0].Key.Code == p_CdePg[0]
                    && header.Group[1].Key.Code == p_CdePg[1]
                    && header.Group[2].Key.Code == p_CdePg[2])
                    return header;
            }
            return null;
        }
        // ----------------------------------------
        internal bool Exists_DataColumnKey(string[] p_DataColumnKey)
        // ----------------------------------------
        {
            // Same three-code comparison as GetHeaderFromCdePg, answering only whether a matching
            // header exists.
            foreach (vswCubeHeader vHeader in this.m_Headers)
            {
                if (vHeader.Group[0].Key.Code == p_DataColumnKey[0])
                    if (vHeader.Group[1].Key.Code == p_DataColumnKey[1])
                        if (vHeader.Group[2].Key.Code == p_DataColumnKey[2])
                            return true;
            }
            return false;
        }
        // ----------------------------------------
        internal vswCubeHeader GetHeaderFromVisibleIndex(int p_VisibleIndex)
        // ----------------------------------------
        {
            // Returns the first header whose VisibleIndex equals the value, or null.
            foreach (vswCubeHeader header in m_Headers)
            {
                if (header.VisibleIndex == p_VisibleIndex)
                    return header;
            }
            return null;
        }
        // ----------------------------------------
        public void SetCalcColumnKey()
        // ----------------------------------------
        {
            // Only calc headers are updated.
            foreach (vswCubeHeader vHeader in m_Headers)
            {
                if (vHeader.IsCalc)
                    vHeader.f_SetAttributeWithAxisLookupRules();
            }
        }
        // ----------------------------------------
        internal void Build_TextToWrite()
        // ----------------------------------------
        {
            foreach (vswCubeHeader vHeader in m_Headers)
                vHeader.Build_TextToWrite();
        }
        // ----------------------------------------
        internal void Init_LevelKeys()
        // ----------------------------------------
        {
            // Both performance keys are replaced by new keys first, so levels 0 and 1 need entries
            // even with one level, and no earlier code survives. With one level nothing more is
            // done.
            m_Level[0].PerformanceKey = new vswCubeKey();
            m_Level[1].PerformanceKey = new vswCubeKey();

            switch (m_NbLevels)
            {
                case 1:
                    return;
                case 2:
                    // With two levels, the first calc header with an empty operator at calc level
                    // 2 gives its level 2 key code to level 1.
                    for (int h = 0; h < m_Headers.Count; h++)
                    {
                        if (m_Headers[h].IsCalc && m_Headers[h].Calc.Operat == "" && m_Headers[h].Calc.Level == 2)
                        {
                            m_Level[1].PerformanceKey.Code = m_Headers[h].Group[2].Key.Code;
                            return;
                        }
                    }
                    return;
                case 3:
                    // With three levels, calc headers with an empty operator are scanned in order.
                    // Level 2 ones keep overwriting the level 1 key, and the first level 1 one
                    // sets the level 0 key and ends the scan, so only earlier headers can set the
                    // level 1 key.
                    for (int h = 0; h < m_Headers.Count; h++)
                    {
                        if (!m_Headers[h].IsCalc || m_Headers[h].Calc.Operat != "")
                            continue;
                        if (m_Headers[h].Calc.Level == 1)
                        {
                            m_Level[0].PerformanceKey.Code = m_Headers[h].Group[1].Key.Code;
                            return;
                        }
                        if (m_Headers[h].Calc.Level == 2)
                            m_Level[1].PerformanceKey.Code = m_Headers[h].Group[2].Key.Code;
                    }
                    break;
            }
        }

        // ----------------------------------------
        internal Dictionary<string, string> GetNumerateurs(int p_LastLevelIndex, List<string> p_NumerateurList)
        // ----------------------------------------
        {
            // One entry per measure name, mapped to the total key that GetNumerateur finds; a
            // duplicate name in the list makes Dictionary.Add throw ArgumentException.
            Dictionary<string, string> vDic = new Dictionary<string, string>();
            foreach (string vMesCubeName in p_NumerateurList)
                vDic.Add(vMesCubeName, GetNumerateur(p_LastLevelIndex, vMesCubeName));

            return vDic;
        }

        // ----------------------------------------
        internal string GetNumerateur(int p_LevelIndex, string p_NumerateurMesCubeName)
        // ----------------------------------------
        {
            string vResult = "";
            // Out-of-range levels show a message and give an empty result. The last level has
            // nothing below it, so it also gives an empty result.
            if (p_LevelIndex < FirstLevelndex || p_LevelIndex > this.m_Level.GetUpperBound(0))
            {
                System.Windows.MessageBox.Show("Error: p_LevelIndex < baseLevelIndex!!" + p_LevelIndex.ToString());
                return vResult;
            }

            if (p_LevelIndex == m_Level.GetUpperBound(0))
                return vResult;

            // The first total calc at the level just below gives its key code on that level; on
            // the measure axis it must also belong to the asked measure. Example: asking level 1
            // for measure M returns the level 2 code of the first level 2 total of M, or empty
            // when there is none.
            foreach (vswCubeHeader vHeader in m_Headers)
            {
                if (vHeader.IsCalc)
                    if (vHeader.Calc.IsTotal)
                        if (vHeader.Calc.Level == p_LevelIndex + 1)
                        {
                            if (m_Cube.MeasureDimension == m_Dimension)
                                if (vHeader.Calc.MeasureCubeName != p_NumerateurMesCubeName)
                                    continue;
                            vResult = vHeader.Group[p_LevelIndex + 1].Key.Code;
                            break;
                        }
            }
            return vResult;
        }
        // ----------------------------------------
        internal void Init_Scores()
        // ----------------------------------------
        {
            // Each plain header gets its own clone of the cube score, so changes to one header's
            // score do not reach the cube or other headers; calc headers keep theirs.
            for (int h = 0; h < m_Headers.Count; h++)
            {
                if (m_Headers[h].IsCalc)
                    continue;
                m_Headers[h].Score = (vswCubeScore)m_Cube.Score.Clone();
            }
        }
        // ----------------------------------------
        internal void ReCalc_ScoreProgression()
        // ----------------------------------------
        {
            // The sort direction is taken from the first of levels 0 to 2 whose field name passes
            // the check; when none does, ascending order is assumed.
            bool vDescendingSort = false;
            for (int l = 0; l <= 2; l++)
            {
                if (m_Level[l].FieldName.StartsWith(""))
                {
                    vDescendingSort = m_Level[l].DescendingSort;
                    break;
                }
            }

            // Each progression header is linked to the nearest header of the same score group in
            // one direction: the next one when descending, the previous one otherwise. Example,
            // ascending: with progression headers at 1 and 3 in one group, 3 points to 1, and 1
            // keeps its old value because no earlier match exists.
            if (vDescendingSort)
            {
                for (int i = m_Headers.Count - 1; i >= 0; i--)
                {
                    if (m_Headers[i].Score.ScoreType != eCubeScoreType.Progression)
                        continue;
                    for (int j = i + 1; j <= m_Headers.Count - 1; j++)
                    {
                        if (IsSameScoreGroup(i, j))
                        {
                            m_Headers[i].ScoreProgressionIndex = j;
                            break;
                        }
                    }
                }
                return;
            }

            for (int i = 0; i <= m_Headers.Count - 1; i++)
            {
                if (m_Headers[i].Score.ScoreType != eCubeScoreType.Progression)
                    continue;
                for (int j = i - 1; j >= 0; j--)
                {
                    if (IsSameScoreGroup(i, j))
                    {
                        m_Headers[i].ScoreProgressionIndex = j;
                        break;
                    }
                }
            }
        }
        // ----------------------------------------
        private bool IsSameScoreGroup(int p_Index, int p_OtherIndex)
        // ----------------------------------------
        {
            // Only levels flagged IsScoreGroup and present for the current level count take part,
            // and the key codes on each must match. The other header must also be a progression
            // score, so links always lead to another progression header.
            bool vResult = true;

            if (m_NbLevels == 3 && m_Level[0].IsScoreGroup)
                vResult = m_Headers[p_OtherIndex].Group[0].Key.Code == m_Headers[p_Index].Group[0].Key.Code;

            if (vResult && m_NbLevels >= 2 && m_Level[1].IsScoreGroup)
                vResult = m_Headers[p_OtherIndex].Group[1].Key.Code == m_Headers[p_Index].Group[1].Key.Code;

            if (vResult && m_Level[2].IsScoreGroup)
                vResult = m_Headers[p_OtherIndex].Group[2].Key.Code == m_Headers[p_Index].Group[2].Key.Code;

            if (vResult)
                vResult = m_Headers[p_OtherIndex].Score.ScoreType == eCubeScoreType.Progression;

            return vResult;
        }
        // ----------------------------------------
        internal void RedimColonnes()
        // ----------------------------------------
        {
            vswCubeHeader vHeader;

            // Widths, heights and line counts of levels 0 to 2 start from zero, so the fits below
            // measure only the current headers.
            for (int l = 0; l <= 2; l++)
            {
                m_Level[l].Width = 0;
                m_Level[l].Height = 0;
                m_Level[l].NbLines = 0;
            }

            // First pass: every visible header owning a cell (span above zero) fits that level.
            // Levels 0 and 1 take plain headers only; level 2 takes all headers.
            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                vHeader = m_Headers[h];
                if (!vHeader.Visible) continue;

                if (m_NbLevels == 3 && vHeader[0].Span > 0 && !vHeader.IsCalc)
                    vHeader.Fit_Headers(ref m_Level[0]);
                if (m_NbLevels >= 2 && vHeader[1].Span > 0 && !vHeader.IsCalc)
                    vHeader.Fit_Headers(ref m_Level[1]);
                if (vHeader[2].Span > 0)
                    vHeader.Fit_Headers(ref m_Level[2]);
            }

            // Second pass, run after all plain widths are known: calc headers owning level 0 or 1
            // cells adjust those widths through the level array.
            if (m_NbLevels >= 2)
            {
                for (int h = 0; h <= (m_Headers.Count - 1); h++)
                {
                    vHeader = m_Headers[h];
                    if (!vHeader.Visible) continue;

                    if (m_NbLevels == 3 && vHeader[0].Span > 0 && vHeader.IsCalc)
                        vHeader.UpdateCalcLevelWidth(ref m_Level, 0);
                    if (vHeader[1].Span > 0 && vHeader.IsCalc)
                        vHeader.UpdateCalcLevelWidth(ref m_Level, 1);
                }
            }

            // A level left at zero width by both passes falls back to the cube cell width.
            if (m_NbLevels == 3 && m_Level[0].Width == 0)
                m_Level[0].Width = m_Cube.CellWidth;

            if (m_NbLevels >= 2 && m_Level[1].Width == 0)
                m_Level[1].Width = m_Cube.CellWidth;

            if (m_Level[2].Width == 0)
                m_Level[2].Width = m_Cube.CellWidth;
        }

        // ----------------------------------------
        /// <summary>
        /// Tailles de l'axe (largeurs des niveaux et hauteurs des lignes, ou l'inverse), position de
        /// chaque entête, puis leurs boîtes ; la dernière boîte d'une colonne reçoit une marge basse.
        /// </summary>
        internal void ComputeLayout()
        // ----------------------------------------
        {
            // On the row axis, level widths add up to the width and header heights to the height,
            // each header first getting its bounds from Initilize_Bounds; the column axis swaps
            // the two.
            if (m_Dimension == eCubeDimension.Row)
            {
                for (int l = 0; l <= 2; l++)
                    m_Width += m_Level[l].Width;
                m_Height = 0;
                foreach (vswCubeHeader vHeader in m_Headers)
                {
                    vHeader.Initilize_Bounds();
                    m_Height += vHeader.Height;
                }
            }
            else
            {
                for (int l = 0; l <= 2; l++)
                    m_Height += m_Level[l].Height;
                // Ten extra units reserve the bottom padding given below to each visible column
                // header's last box.
                m_Height += 10;
                m_Width = 0;
                foreach (vswCubeHeader vHeader in m_Headers)
                {
                    vHeader.Initilize_Bounds();
                    m_Width += vHeader.Width;
                }
            }

            // Boxes are fitted only after every header has bounds from the loops above.
            foreach (vswCubeHeader vHeader in m_Headers)
                vHeader.Set_BoxesToFit();

            if (m_Dimension == eCubeDimension.Column)
            {
                foreach (vswCubeHeader vHeader in m_Headers)
                {
                    if (!vHeader.Visible)
                        continue;
                    // Matches the ten units already added to the axis height.
                    vHeader.LastBox.Padding_Bottom = 10;
                    vHeader.LastBox.Height += 10;
                }
            }
        }

        // ----------------------------------------
        /// <summary>
        /// Entêtes visibles du niveau pour les mesures données (pour le graphique) ; la ligne « autres »
        /// est reprise sauf si on l'ignore.
        /// </summary>
        public List<vswCubeHeader> GetHeaderList(int p_LevelIndex, List<string> p_MeasureList, bool p_IgnorerAutres)
        // ----------------------------------------
        {
            // Returns headers rather than labels, with filters close to GetLabelList_Standard. On
            // an axis without measures, a matching header is added once per measure in
            // p_MeasureList.
            List<vswCubeHeader> vList = new List<vswCubeHeader>();

            if (p_LevelIndex < FirstLevelndex || p_LevelIndex > m_Level.GetUpperBound(0))
            {
                System.Windows.MessageBox.Show("Error: p_LevelIndex " + p_LevelIndex.ToString());
                return vList;
            }

            int vOtherIndex = p_IgnorerAutres ? -1 : m_OtherRowIndex;
            Dictionary<string, string> vKeys = GetNumerateurs(p_LevelIndex, p_MeasureList);
            // When level 2 holds measures and level 1 carries several keys, only the report total
            // level calcs of each measure are kept.
            bool vTotalOnly = p_LevelIndex == 2 && m_NbLevels > 1 && m_Level[2].IsMeasure && Exists_Several_Keys_OnLevel(1);

            for (int h = 0; h < m_Headers.Count; h++)
            {
                vswCubeHeader vHeader = m_Headers[h];
                if (!vHeader.Visible || (vHeader.IsCalc && !vHeader.Calc.IsVisibleInGraph))
                    continue;

                foreach (KeyValuePair<string, string> vKey in vKeys)
                {
                    if (vTotalOnly)
                    {
                        if (vHeader.IsLevelCalc && vHeader.Calc.IsReportTotal && vHeader.MeasureCubeName == vKey.Key)
                            vList.Add(vHeader);
                    }
                    else if (vKey.Value.Length == 0)
                    {
                        // No total key below: plain headers or the other row are taken, with the
                        // measure check on the measure axis only.
                        if ((!vHeader.IsLevelCalc || h == vOtherIndex)
                            && (m_Cube.MeasureDimension != m_Dimension || vHeader.MeasureCubeName == vKey.Key))
                            vList.Add(vHeader);
                    }
                    else if ((vHeader.Group[p_LevelIndex + 1].Key.Code == vKey.Value || h == vOtherIndex)
                        && (m_Cube.MeasureDimension != m_Dimension || vHeader.MeasureCubeName == vKey.Key))
                    {
                        vList.Add(vHeader);
                    }
                }
            }

            return vList;
        }

        // ----------------------------------------
        internal void ReCalc_Span()
        // ----------------------------------------
        {
            int vLevelMeasureCount;

            // Levels are reset, then line counts are worked out in two passes. The first pass
            // handles each visible cell owning a span, per subgroup when the level is split. The
            // second runs per level group for every visible header, only after all owners have
            // counts from the first pass.
            for (int l = 0; l <= 2; l++)
                m_Level[l].Reset();

            for (int i = FirstLevelndex; i <= 2; i++)
            {
                if (m_Level[i].NbSubLevels > 0)
                {
                    vLevelMeasureCount = m_Level[i].NbSubLevels;
                    for (int s = 0; s <= (vLevelMeasureCount - 1); s++)
                    {
                        foreach (vswCubeHeader vHeader in m_Headers)
                        {
                            if (vHeader.Visible && vHeader[i].SubGroup[s].Span > 0)
                                vHeader[i].SubGroup[s].Calculate_NbLines();
                        }
                    }
                }
                else
                {
                    foreach (vswCubeHeader vHeader in m_Headers)
                    {
                        if (vHeader.Visible && vHeader[i].Span > 0)
                            vHeader[i].Calculate_NbLines();
                    }
                }
            }

            for (int i = FirstLevelndex; i <= (2); i++)
            {
                if (m_Level[i].NbSubLevels > 0)
                {
                    vLevelMeasureCount = m_Level[i].NbSubLevels;
                    for (int s = 0; s <= (vLevelMeasureCount - 1); s++)
                    {
                        foreach (vswCubeHeader vHeader in m_Headers)
                        {
                            if (!vHeader.Visible) continue;
                            vHeader[i].SubGroup[s].Calculate_NbLines_Level_SubGroup();
                        }
                        // A split level's line count is the sum of its sublevels' counts.
                        m_Level[i].NbLines += m_Level[i].SubLevel[s].NbLines;
                    }
                }
                else
                {
                    foreach (vswCubeHeader vHeader in m_Headers)
                    {
                        if (!vHeader.Visible) continue;
                        vHeader[i].Calculate_NbLines_Level_Group();
                    }
                }
            }

            // Heights come last, computed from the line counts.
            for (int i = FirstLevelndex; i <= 2; i++)
                m_Level[i].ComputeHeight();
        }
        // ----------------------------------------
        internal void Clear_Highlight()
        // ----------------------------------------
        {
            for (int h = 0; h < m_Headers.Count; h++)
                m_Headers[h].Highlight_IsEqualized = false;
        }

        /// Objet               : Réinitialisation de la taille des spans des lignes masquées
        // ----------------------------------------
        internal void ClearSpan()
        // ----------------------------------------
        {
            // Hidden headers give their box back on levels 0 and 1 (when present) before all their
            // own spans are zeroed, so the visible headers keep boxes that add up.
            for (int h = 0; h < m_Headers.Count; h++)
            {
                if (m_Headers[h].Visible)
                    continue;

                if (m_NbLevels == 3)
                    TransferSpan(h, 0);
                if (m_NbLevels >= 2)
                    TransferSpan(h, 1);

                foreach (vswCubeHeaderGroup vGroup in m_Headers[h].Group)
                {
                    vGroup.Span = 0;
                    vGroup.Span_AcrossLevels = 0;
                }
            }
        }
        // ----------------------------------------
        private void TransferSpan(int p_Index, int p_Level)
        // ----------------------------------------
        {
            // A covered cell shrinks by one the box of the header that opens it. An owning cell
            // spanning several headers hands the rest to the next header: an owner of span 3 that
            // is hidden leaves the next header with span 2. An owner of span 1 has nothing to pass
            // on.
            if (m_Headers[p_Index].Group[p_Level].Span == 0)
            {
                vswCubeHeader vFirstHeader = m_Headers[p_Index].GetFirstHeaderOfBox(p_Level);
                if (vFirstHeader != null)
                    vFirstHeader.Group[p_Level].Span--;
                return;
            }

            if (m_Headers[p_Index].Group[p_Level].Span > 1)
                m_Headers[p_Index + 1].Group[p_Level].Span = m_Headers[p_Index].Group[p_Level].Span - 1;
        }

        // ----------------------------------------
        internal void ReCalc_SplitMeasures()
        // ----------------------------------------
        {
            // Single-level axes have nothing to split. Levels from the first up to 1 are handled
            // only when they do not hold measures.
            if (m_NbLevels == 1) return;

            for (int i = FirstLevelndex; i <= (1); i++)
            {
                if (!m_Level[i].IsMeasure)
                    ReCalcSplitMesures(i);
                else
                    continue;
            }

        }

        // ----------------------------------------
        private bool ReCalcSplitMesures(int p_Level)
        // ----------------------------------------
        {
            // Scans visible headers whose cell at p_Level stretches over more than one level,
            // cutting their label into segments. Consecutive headers sharing the segment for this
            // level are merged into the first one's box. Each merged header, and finally the box
            // owner, has its cell split so the level below shows the rest. Returns true if any
            // merge happened.
            string[] vTextSegments = null;
            bool vFlag_Change = false;
            bool vResult = false;

            string vParent = "";
            vswCubeHeader vHeaderParent = null;
            int vParentSpliter = -1;
            int vSpliter, vSegmentIndex;
            bool v_MultiLine;

            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (!m_Headers[h].Visible)
                {
                    continue;
                }

                // A cell covering one level or less ends the current run, splitting its owner
                // first if anything was merged into it.
                if (m_Headers[h].Group[p_Level].Span_AcrossLevels <= 1)
                {
                    if (vFlag_Change) SplitGroup(vHeaderParent.Group, p_Level, vParentSpliter);
                    vParent = "";
                    vHeaderParent = null;
                    vParentSpliter = -1;
                    vFlag_Change = false;
                    continue;
                }

                vswCubeHeader vHeader = m_Headers[h];
                // A split index kept from an earlier split says which level's label to cut;
                // otherwise this level's own label is used. The segment index is the distance
                // between the two levels. Example: level 1 split from level 0 reads segment 1 of
                // the level 0 label.
                if (vHeader.Group[p_Level].SplitLevelIndex > -1)
                    vSpliter = vHeader.Group[p_Level].SplitLevelIndex;
                else
                    vSpliter = p_Level;

                // Only plain headers use multi-line segmentation, and only when the level has a
                // display field.
                v_MultiLine = !vHeader.IsCalc && m_Level[p_Level].DisplayFieldName.Length > 0;

                vTextSegments = vHeader.Group[vSpliter].Key.GetLabelSegmentTab(m_Level[vSpliter].TitleDisplay, v_MultiLine);
                vSegmentIndex = p_Level - vSpliter;

                // Labels with fewer than two segments, or with too few to reach this level's
                // segment, cannot be merged and end the run.
                if (vTextSegments.Length < 2 || vSegmentIndex > vTextSegments.Length - 1)
                {
                    if (vFlag_Change) SplitGroup(vHeaderParent.Group, p_Level, vParentSpliter);
                    vParent = "";
                    vHeaderParent = null;
                    vParentSpliter = -1;
                    vFlag_Change = false;
                    continue;
                }

                // A new segment starts a run with this header as box owner; the previous owner is
                // split first if it took merged headers.
                if (vParent != vTextSegments[vSegmentIndex])
                {
                    if (vFlag_Change) SplitGroup(vHeaderParent.Group, p_Level, vParentSpliter);
                    vParent = vTextSegments[vSegmentIndex];
                    vHeaderParent = vHeader;
                    vParentSpliter = vSpliter;
                    vFlag_Change = false;
                    continue;
                }

                // Same segment as the owner: this header's cell is covered, the owner's box grows,
                // and this header's own cell is split at once.
                vHeader.Group[p_Level].Span = 0;
                vHeaderParent.Group[p_Level].Span++;
                SplitGroup(vHeader.Group, p_Level, vSpliter);
                vFlag_Change = true;
                vResult = true;
            }

            // The last run is finished after the loop.
            if (vFlag_Change)
                SplitGroup(vHeaderParent.Group, p_Level, vParentSpliter);

            return vResult;
        }

        // ----------------------------------------
        private void SplitGroup(List<vswCubeHeaderGroup> p_Groups, int p_Level, int p_Spliter)
        // ----------------------------------------
        {
            // Cuts a cell spanning several levels. The level below becomes an owned cell covering
            // the remaining levels, and the cell itself shrinks to one level, or to zero when
            // covered. Example: Span_AcrossLevels 2 at level 1 gives level 2 a one-level cell.
            // p_Level + 1 must exist in p_Groups. The first split index recorded on the cell is
            // kept.
            p_Groups[p_Level + 1].Span = 1;
            p_Groups[p_Level + 1].Span_AcrossLevels = p_Groups[p_Level].Span_AcrossLevels - 1;

            if (p_Groups[p_Level].Span == 0)
                p_Groups[p_Level].Span_AcrossLevels = 0;
            else
                p_Groups[p_Level].Span_AcrossLevels = 1;

            if (p_Groups[p_Level].SplitLevelIndex == -1)
                p_Groups[p_Level].SplitLevelIndex = p_Spliter;

            p_Groups[p_Level + 1].SplitLevelIndex = p_Spliter;
        }

        // ----------------------------------------
        internal void ReCalc_SubLevels()
        // ----------------------------------------
        {
            // Applies only when level 2 holds measures. Label segments are first merged until no
            // run qualifies, then subgroups are created. Sublevels are then split one after
            // another, stopping at the first that cannot be split. NbSubLevels counts the
            // sublevels in use, starting at 1.
            int vNbSubLevels = 1;
            int vLevel = 2;
            bool vFlag_Change = false;
            int vSubLevelCount = 0;

            if (!m_Level[vLevel].IsMeasure)
                return;

            vSubLevelCount = m_Level[vLevel].SubLevel.Count;

            do
            {
                // A check-only pass decides whether to merge; the merge is then done, and the
                // check repeats until nothing qualifies.
                vFlag_Change = MergeSubLevelSegments(true);
                if (vFlag_Change)
                    MergeSubLevelSegments(false);
            } while (vFlag_Change);

            foreach (vswCubeHeader vHeader in m_Headers)
                vHeader.Group[vLevel].CreateSubGroups();

            for (int s = 0; s <= vSubLevelCount - 2; s++)
            {
                if (!CanSplitSubLevel(s))
                    break;
                SplitSubLevel(s);
                vNbSubLevels++;
            }

            m_Level[vLevel].NbSubLevels = vNbSubLevels;

            // When fewer sublevels are used than defined, subgroups that ran to the last defined
            // sublevel are cut to end at the last used one. Example with 3 defined and 2 used: a
            // subgroup 0 spanning 3 becomes 2, and a subgroup 1 spanning 2 becomes 1.
            if (vNbSubLevels < vSubLevelCount)
            {
                foreach (vswCubeHeader vHeader in m_Headers)
                {
                    if (!vHeader.Visible)
                        continue;
                    for (int s = 0; s <= vNbSubLevels - 1; s++)
                    {
                        if (vHeader.Group[vLevel].SubGroup[s].Span_AcrossLevels == vSubLevelCount - s)
                            vHeader.Group[vLevel].SubGroup[s].Span_AcrossLevels = vNbSubLevels - s;
                    }
                }
            }
        }

        // ----------------------------------------
        /// <summary>
        /// Vrai si deux entêtes visibles du sous-niveau donné portent le même segment sous les mêmes
        /// libellés parents : le sous-niveau peut être découpé
        /// </summary>
        private bool CanSplitSubLevel(int p_SubLevel)
        // ----------------------------------------
        {
            // Mirrors SplitSubLevel's walk without changing anything. Labels too short to reach
            // the segment are skipped instead of padded. Returns true at the first header that
            // would merge into a previous one.
            int vLevel = 2;
            string[] vLabels = new string[] { "", "" };
            string[] vPreviousLabels = new string[] { "", "" };
            string vPreviousSegment = "";
            string[] vTextSegments;
            vswCubeHeaderGroup vGroup;
            vswCubeHeaderGroup vSubGroup;
            int vSpliter;
            int vSegmentIndex;
            bool vMultiLine;

            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (!m_Headers[h].Visible)
                    continue;

                vMultiLine = !m_Headers[h].IsCalc && m_Level[vLevel].DisplayFieldName.Length > 0;
                vLabels[0] = m_NbLevels == 3 ? m_Headers[h].Group[0].Key.GetLabel(m_Level[0].TitleDisplay, vMultiLine, "") : "";
                vLabels[1] = m_NbLevels >= 2 ? m_Headers[h].Group[1].Key.GetLabel(m_Level[1].TitleDisplay, vMultiLine, "") : "";

                vGroup = m_Headers[h].Group[vLevel];
                vSubGroup = vGroup.SubGroup[p_SubLevel];

                // Only subgroups owning exactly one header can be merged; any other span resets
                // the comparison.
                if (vSubGroup.Span != 1)
                {
                    vPreviousLabels = (string[])vLabels.Clone();
                    vPreviousSegment = "";
                    continue;
                }

                vSpliter = vSubGroup.SplitLevelIndex > -1 ? vSubGroup.SplitLevelIndex : p_SubLevel;
                vTextSegments = vGroup.SubGroup[vSpliter].Key.GetLabelSegmentTab(m_Level[vLevel].TitleDisplay, false);
                vSegmentIndex = p_SubLevel - vSpliter;

                if (vTextSegments.Length < 2 || vSegmentIndex > vTextSegments.Length - 1)
                {
                    vPreviousLabels = (string[])vLabels.Clone();
                    vPreviousSegment = "";
                    continue;
                }

                // A merge needs the same parent labels on levels 0 and 1, the same segment, and no
                // box opening at this header on the sublevel above.
                if (vPreviousLabels[0] != vLabels[0] || vPreviousLabels[1] != vLabels[1]
                    || vPreviousSegment != vTextSegments[vSegmentIndex]
                    || (p_SubLevel > 0 && vGroup.SubGroup[p_SubLevel - 1].Span > 0))
                {
                    vPreviousLabels = (string[])vLabels.Clone();
                    vPreviousSegment = vTextSegments[vSegmentIndex];
                }
                else
                {
                    return true;
                }
            }

            return false;
        }

        // ----------------------------------------
        private bool MergeSubLevelSegments(bool p_CheckOnly)
        // ----------------------------------------
        {
            // Walks visible headers in runs that share the level 1 text and the first segment of
            // the level 2 key. Each run is pasted through PasteFirstSegments when it ends, or only
            // reported in check mode. A second segment that differs inside a run stops the scan
            // and returns false, while runs closed before that point keep their pastes.
            string[] vTextSegments = null;
            string vParentText = "";
            string vPreviousParentText = "";
            string vFirstSegment = "";
            string vSecondSegment = "";
            // int.MaxValue - 1 marks that no run is open: PasteFirstSegments then sees an end not
            // past the start and does nothing.
            int vStart = int.MaxValue - 1;
            int vLevel = 2;
            bool vResult = false;
            int h;

            for (h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (!m_Headers[h].Visible)
                    continue;

                if (m_NbLevels >= 2)
                    vParentText = m_Headers[h].Group[vLevel - 1].Key.Text;
                else
                    vParentText = "";

                vTextSegments = m_Headers[h].Group[vLevel].Key.GetTextSegments();

                // A key with fewer than two segments ends the open run.
                if (vTextSegments.Length < 2)
                {
                    if (PasteFirstSegments(vLevel, vStart, h, p_CheckOnly))
                        vResult = true;
                    vPreviousParentText = vParentText;
                    vFirstSegment = "";
                    vSecondSegment = "";
                    vStart = int.MaxValue - 1;
                    continue;
                }

                if (vFirstSegment != vTextSegments[0] || vPreviousParentText != vParentText)
                {
                    if (PasteFirstSegments(vLevel, vStart, h, p_CheckOnly))
                        vResult = true;
                    vPreviousParentText = vParentText;
                    vFirstSegment = vTextSegments[0];
                    vSecondSegment = vTextSegments[1];
                    vStart = h;
                    continue;
                }

                if (vSecondSegment != vTextSegments[1])
                {
                    vSecondSegment = vTextSegments[1];
                    vStart = int.MaxValue - 1;
                    vResult = false;
                    break;
                }
            }

            // After a full scan h equals Count, which closes the last run; after the break the
            // start was reset, so nothing is pasted.
            if (PasteFirstSegments(vLevel, vStart, h, p_CheckOnly))
                vResult = true;

            return vResult;
        }

        // ----------------------------------------
        private bool PasteFirstSegments(int p_Level, int p_Start, int p_End, bool p_CheckOnly)
        // ----------------------------------------
        {
            // Acts on headers from p_Start up to but not including p_End, hidden ones in between
            // included; an empty range gives false.
            if (p_End <= p_Start)
                return false;

            if (!p_CheckOnly)
            {
                for (int h = p_Start; h < p_End; h++)
                    m_Headers[h].Group[p_Level].Key.Paste2FirstSegments();
            }
            return true;
        }

        // ----------------------------------------
        private void SplitSubLevel(int p_SubLevel)
        // ----------------------------------------
        {
            // Same merging as ReCalcSplitMesures, applied to the level 2 subgroups at one
            // sublevel. A header with the same parent labels and segment as the current owner has
            // its subgroup covered, the owner's subgroup grows, and the split is pushed to the
            // next sublevel.
            int vLevel = 2;
            string[] vLabels = new string[] { "", "" };
            string[] vPreviousLabels = new string[] { "", "" };
            string vPreviousText = "";
            string[] vTextSegments;
            vswCubeHeaderGroup vGroup;
            vswCubeHeaderGroup vSubGroup;
            vswCubeHeaderGroup vParentGroup = null;
            int vParentSpliter = -1;
            int vSpliter;
            int vSegmentIndex;
            bool vMultiLine;

            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (!m_Headers[h].Visible)
                    continue;

                vMultiLine = !m_Headers[h].IsCalc && m_Level[vLevel].DisplayFieldName.Length > 0;

                if (m_NbLevels == 3)
                    vLabels[0] = m_Headers[h].Group[0].Key.GetLabel(m_Level[0].TitleDisplay, vMultiLine, "");
                else
                    vLabels[0] = "";

                if (m_NbLevels >= 2)
                    vLabels[1] = m_Headers[h].Group[1].Key.GetLabel(m_Level[1].TitleDisplay, vMultiLine, "");
                else
                    vLabels[1] = "";

                vGroup = m_Headers[h].Group[vLevel];
                vSubGroup = vGroup.SubGroup[p_SubLevel];

                if (vSubGroup.Span != 1)
                {
                    if (vParentGroup != null)
                        SplitGroup(vParentGroup.SubGroup, p_SubLevel, vParentSpliter);
                    vPreviousLabels = (string[])vLabels.Clone();
                    vPreviousText = "";
                    vParentGroup = null;
                    vParentSpliter = -1;
                    continue;
                }

                if (vSubGroup.SplitLevelIndex > -1)
                    vSpliter = vSubGroup.SplitLevelIndex;
                else
                    vSpliter = p_SubLevel;

                vTextSegments = vGroup.SubGroup[vSpliter].Key.GetLabelSegmentTab(m_Level[vLevel].TitleDisplay, false);
                vSegmentIndex = p_SubLevel - vSpliter;

                // Labels too short for this sublevel are padded with empty segments, so they can
                // still be compared and merged.
                if (vSegmentIndex > vTextSegments.Length - 1)
                {
                    int vOldLength = vTextSegments.Length;
                    Array.Resize<string>(ref vTextSegments, vSegmentIndex + 1);
                    for (int i = vOldLength; i <= vSegmentIndex; i++)
                        vTextSegments[i] = "";
                }

                if (vPreviousLabels[0] != vLabels[0] || vPreviousLabels[1] != vLabels[1]
                    || vPreviousText != vTextSegments[vSegmentIndex]
                    || (p_SubLevel > 0 && vGroup.SubGroup[p_SubLevel - 1].Span > 0))
                {
                    if (vParentGroup != null)
                        SplitGroup(vParentGroup.SubGroup, p_SubLevel, vParentSpliter);
                    vPreviousLabels = (string[])vLabels.Clone();
                    vPreviousText = vTextSegments[vSegmentIndex];
                    vParentGroup = vGroup;
                    vParentSpliter = vSpliter;
                }
                else
                {
                    vSubGroup.Span = 0;
                    vParentGroup.SubGroup[p_SubLevel].Span++;
                    SplitGroup(vGroup.SubGroup, p_SubLevel, vSpliter);
                }
            }

            if (vParentGroup != null)
                SplitGroup(vParentGroup.SubGroup, p_SubLevel, vParentSpliter);
        }
        #endregion

        #region "Methodes internes"

        // ----------------------------------------
        public void Init_SortArrows()
        // ----------------------------------------
        {
            // Sort arrows are set only on the column axis, on each header's last box when it has
            // one.
            if (m_Dimension != eCubeDimension.Axis_COLUMN)
                return;

            for (int z = 0; z <= (m_Headers.Count - 1); z++)
            {
                if (m_Headers[z].LastBox != null)
                    m_Headers[z].LastBox.Init_SortArrows();
            }
        }

        // ----------------------------------------
        // Indique si l'on a besoin des lignes plafond
        public bool ExistTopRows()
        // ----------------------------------------
        {
            // True as soon as any level asks for top rows.
            for (int c = 0; c <= (m_Level.GetUpperBound(0)); c++)
            {
                if (m_Level[c].TopRows > 0)
                    return true;
            }
            return false;
        }
        #endregion

        #region "Export"
        // ----------------------------------------
        public string[,] GetExportList(bool p_flag_repeter_libelle)
        // ----------------------------------------
        {
            // Builds a matrix with one row per level or sublevel and one column per visible
            // header. vLevelIndex is the current header's column, and vLigneCounter the row within
            // it.
            int vLigneCounter = -1, vLevelIndex = -1;
            string[,] vList = null;

            // Rows come from NbLevels_AndSubLevels and columns from m_VisibleCount, so the visible
            // count must be current when this runs.
            vList = new string[NbLevels_AndSubLevels, m_VisibleCount];

            for (int h = 0; h <= (m_Headers.Count - 1); h++)
            {
                if (!m_Headers[h].Visible) continue;
                vLigneCounter = -1;
                vLevelIndex += 1;
                for (int l = this.FirstLevelndex; l <= 2; l++)
                {
                    // On vérifie si le niveau court sur plusieurs sous niveaux
                    if (m_Level[l].NbSubLevels > 0)
                    {
                        for (int s = 0; s <= (m_Level[l].NbSubLevels - 1); s++)
                        {
                            vLigneCounter += 1;
                            // Without the repeat flag, only the header owning a cell writes its
                            // label, and covered cells stay empty. Example: a level 0 box over
                            // three headers shows its text in the first column only.
                            if (p_flag_repeter_libelle || m_Headers[h].Group[l].SubGroup[s].Span > 0)
                                vList[vLigneCounter, vLevelIndex] = m_Headers[h].Group[l].SubGroup[s].Text;
                            else
                                vList[vLigneCounter, vLevelIndex] = "";
                        }
                    }
                    else
                    {
                        vLigneCounter += 1;
                        if (p_flag_repeter_libelle || m_Headers[h].Group[l].Span > 0)
                            vList[vLigneCounter, vLevelIndex] = m_Headers[h].Group[l].Text;
                        else
                            vList[vLigneCounter, vLevelIndex] = "";

                        // A lone dash is blanked, in unsplit levels only.
                        if (vList[vLigneCounter, vLevelIndex] == "-")
                            vList[vLigneCounter, vLevelIndex] = "";
                    }
                }
            }
            return vList;
        }
        #endregion

        #region "Clés requises"
        // ----------------------------------------
        internal void Complete_CubeTable()
        // ----------------------------------------
        {
            // Adds cube table rows for key combinations required on some level. Nothing happens
            // when no level has required keys or the table is empty. Three levels with one
            // required level use the cross product with the distinct pairs of the other two.
            // Otherwise each level in turn uses its required keys, or the distinct keys found in
            // the table, nested from level 0 down.
            int vNbRequiredLevels = 0;

            // An axis without levels is refused.
            if (m_NbLevels == 0)
            {
                System.Windows.MessageBox.Show("");
                return;
            }

            for (int l = 0; l <= m_Level.GetUpperBound(0); l++)
            {
                if (m_Level[l].RequiredKeys.Count > 0)
                    vNbRequiredLevels++;
            }

            if (vNbRequiredLevels == 0)
                return;

            if (m_Cube.CubeTable.Rows.Count == 0)
                return;

            if (m_NbLevels == 3)
            {
                if (vNbRequiredLevels == 1)
                {
                    AddRows_SingleRequiredLevel();
                    return;
                }
                if (m_Level[0].RequiredKeys.Count != 0)
                    AddRows_RequiredLevel0();
                else
                    AddRows_DistinctLevel0();
                return;
            }

            if (m_NbLevels == 2)
            {
                // With two levels, level 0 is given an empty key, which AddCubeRow does not write
                // when there are fewer than three levels.
                if (m_Level[1].RequiredKeys.Count != 0)
                    AddRows_RequiredLevel1(new vswCubeKey());
                else
                    AddRows_DistinctLevel1(new vswCubeKey());
                return;
            }

            // One level: only level 2's required keys are added, with empty keys for the unused
            // levels.
            AddRows_RequiredLevel2(new vswCubeKey(), new vswCubeKey());
        }
        // ----------------------------------------
        private void AddRows_DistinctLevel0()
        // ----------------------------------------
        {
            // Every distinct level 0 value in the table is combined with level 1 keys: the
            // required ones when defined, the distinct ones otherwise.
            ArrayList vKeys = GetDistinctKeys(0);

            if (m_Level[1].RequiredKeys.Count == 0)
            {
                for (int i = 0; i < vKeys.Count; i++)
                    AddRows_DistinctLevel1((vswCubeKey)vKeys[i]);
                return;
            }

            for (int i = 0; i < vKeys.Count; i++)
                AddRows_RequiredLevel1((vswCubeKey)vKeys[i]);
        }
        // ----------------------------------------
        private void AddRows_RequiredLevel0()
        // ----------------------------------------
        {
            vswCubeKey vKey;
            // Required keys are cloned, so each combination works on its own key object.
            int vCount = m_Level[0].RequiredKeys.Count;

            if (m_Level[1].RequiredKeys.Count == 0)
            {
                for (int i = 0; i < vCount; i++)
                {
                    vKey = (vswCubeKey)m_Level[0].RequiredKeys[i].Clone();
                    AddRows_DistinctLevel1(vKey);
                }
                return;
            }

            for (int i = 0; i < vCount; i++)
            {
                vKey = (vswCubeKey)m_Level[0].RequiredKeys[i].Clone();
                AddRows_RequiredLevel1(vKey);
            }
        }
        // ----------------------------------------
        private void AddRows_DistinctLevel1(vswCubeKey p_Key0)
        // ----------------------------------------
        {
            // Distinct level 1 values are read from the table for each level 0 key, without
            // filtering by p_Key0.
            ArrayList vKeys = GetDistinctKeys(1);

            if (m_Level[2].RequiredKeys.Count == 0)
            {
                for (int i = 0; i < vKeys.Count; i++)
                    AddRows_DistinctLevel2(p_Key0, (vswCubeKey)vKeys[i]);
                return;
            }

            for (int i = 0; i < vKeys.Count; i++)
                AddRows_RequiredLevel2(p_Key0, (vswCubeKey)vKeys[i]);
        }
        // ----------------------------------------
        private void AddRows_RequiredLevel1(vswCubeKey p_Key0)
        // ----------------------------------------
        {
            vswCubeKey vKey;
            int vCount = m_Level[1].RequiredKeys.Count;

            if (m_Level[2].RequiredKeys.Count == 0)
            {
                for (int i = 0; i < vCount; i++)
                {
                    vKey = (vswCubeKey)m_Level[1].RequiredKeys[i].Clone();
                    AddRows_DistinctLevel2(p_Key0, vKey);
                }
                return;
            }

            for (int i = 0; i < vCount; i++)
            {
                vKey = (vswCubeKey)m_Level[1].RequiredKeys[i].Clone();
                AddRows_RequiredLevel2(p_Key0, vKey);
            }
        }
        // ----------------------------------------
        private void AddRows_DistinctLevel2(vswCubeKey p_Key0, vswCubeKey p_Key1)
        // ----------------------------------------
        {
            // Each distinct level 2 value gives one row under the given level 0 and 1 keys.
            ArrayList vKeys = GetDistinctKeys(2);

            for (int i = 0; i < vKeys.Count; i++)
                AddCubeRow(p_Key0, p_Key1, (vswCubeKey)vKeys[i]);
        }
        // ----------------------------------------
        private void AddRows_SingleRequiredLevel()
        // ----------------------------------------
        {
            vswCubeKey vKey;
            int vCount;

            // Only the level with required keys takes its values from that list; the other two
            // come as distinct pairs found together in the table. Example: required level 0 keys
            // R1 and R2 with table pairs (a, x) and (b, y) give four rows.
            if (m_Level[0].RequiredKeys.Count > 0)
            {
                foreach (vswCubeKey[] vPair in GetDistinctKeyPairs(1, 2))
                {
                    vCount = m_Level[0].RequiredKeys.Count;
                    for (int i = 0; i < vCount; i++)
                    {
                        vKey = (vswCubeKey)m_Level[0].RequiredKeys[i].Clone();
                        AddCubeRow(vKey, vPair[0], vPair[1]);
                    }
                }
                return;
            }

            if (m_Level[1].RequiredKeys.Count > 0)
            {
                foreach (vswCubeKey[] vPair in GetDistinctKeyPairs(0, 2))
                {
                    vCount = m_Level[1].RequiredKeys.Count;
                    for (int i = 0; i < vCount; i++)
                    {
                        vKey = (vswCubeKey)m_Level[1].RequiredKeys[i].Clone();
                        AddCubeRow(vPair[0], vKey, vPair[1]);
                    }
                }
                return;
            }

            if (m_Level[2].RequiredKeys.Count > 0)
            {
                foreach (vswCubeKey[] vPair in GetDistinctKeyPairs(0, 1))
                {
                    vCount = m_Level[2].RequiredKeys.Count;
                    for (int i = 0; i < vCount; i++)
                    {
                        vKey = (vswCubeKey)m_Level[2].RequiredKeys[i].Clone();
                        AddCubeRow(vPair[0], vPair[1], vKey);
                    }
                }
            }
        }
        // ----------------------------------------
        private void AddCubeRow(vswCubeKey p_Key0, vswCubeKey p_Key1, vswCubeKey p_Key2)
        // ----------------------------------------
        {
            // The row is created first but added only when the key combination passes
            // IsValidKeyCombination; otherwise it is dropped.
            DataRow vRow = m_Cube.CubeTable.NewRow();

            if (!IsValidKeyCombination(p_Key0, p_Key1, p_Key2))
                return;

            // Only levels in use get their code written, plus the display text when the level has
            // a display field.
            if (m_NbLevels == 3)
            {
                vRow[m_Level[0].FieldName] = p_Key0.Code;
                if (m_Level[0].DisplayFieldName.Length > 0)
                    vRow[m_Level[0].DisplayFieldName] = p_Key0.Text;
            }

            if (m_NbLevels >= 2)
            {
                vRow[m_Level[1].FieldName] = p_Key1.Code;
                if (m_Level[1].DisplayFieldName.Length > 0)
                    vRow[m_Level[1].DisplayFieldName] = p_Key1.Text;
            }

            vRow[m_Level[2].FieldName] = p_Key2.Code;
            if (m_Level[2].DisplayFieldName.Length > 0)
                vRow[m_Level[2].DisplayFieldName] = p_Key2.Text;

            vRow[""] = Convert.ToInt32(m_Dimension);
            m_Cube.CubeTable.Rows.Add(vRow);
        }
        // ----------------------------------------
        /// <summary>Une ligne par clé obligatoire du niveau 2, sous les clés des niveaux 0 et 1</summary>
        private void AddRows_RequiredLevel2(vswCubeKey p_Key0, vswCubeKey p_Key1)
        // ----------------------------------------
        {
            for (int i = 0; i < m_Level[2].RequiredKeys.Count; i++)
                AddCubeRow(p_Key0, p_Key1, (vswCubeKey)m_Level[2].RequiredKeys[i].Clone());
        }

        // ----------------------------------------
        /// <summary>Couples distincts de clés de deux niveaux dans la table du cube</summary>
        private ArrayList GetDistinctKeyPairs(int p_Level1, int p_Level2)
        // ----------------------------------------
        {
            ArrayList vList = new ArrayList();
            HashSet<string> vSeen = new HashSet<string>();
            int[] vLevels = new int[] { p_Level1, p_Level2 };
            vswCubeKey[] vPair;
            string vFieldName;
            string vDisplayFieldName;

            // Rows are read sorted by both fields. Codes and texts are trimmed at the end, and a
            // DBNull value leaves the key's default.
            foreach (DataRow vRow in m_Cube.CubeTable.Select("", "[" + m_Level[p_Level1].FieldName + "], [" + m_Level[p_Level2].FieldName + "]"))
            {
                vPair = new vswCubeKey[2];
                for (int i = 0; i <= 1; i++)
                {
                    vPair[i] = new vswCubeKey();
                    vFieldName = m_Level[vLevels[i]].FieldName;
                    vDisplayFieldName = m_Level[vLevels[i]].DisplayFieldName;
                    if (!Convert.IsDBNull(vRow[vFieldName]))
                        vPair[i].Code = Convert.ToString(vRow[vFieldName]).TrimEnd();
                    if (vDisplayFieldName.Length > 0 && !Convert.IsDBNull(vRow[vDisplayFieldName]))
                        vPair[i].Text = Convert.ToString(vRow[vDisplayFieldName]).TrimEnd();
                }
                // HashSet.Add returns false for a pair already seen. The null character between
                // the codes keeps pairs such as (ab, c) and (a, bc) apart.
                if (vSeen.Add(vPair[0].Code + "\0" + vPair[1].Code))
                    vList.Add(vPair);
            }

            return vList;
        }

        // ----------------------------------------
        private ArrayList GetDistinctKeys(int p_Level)
        // ----------------------------------------
        {
            // Sorting by the level field puts equal values next to each other, so a new key starts
            // whenever a value differs from the previous row's by IsSameValue. DBNull cells in the
            // field and display field are replaced by empty strings in the table itself. Each
            // key's text comes from the first row of its run.
            object vPreviousValue = null;
            bool vFirst = true;
            ArrayList vList = new ArrayList();
            string vFieldName = m_Level[p_Level].FieldName;
            string vDisplayFieldName = m_Level[p_Level].DisplayFieldName;
            bool vFlag_Display = vDisplayFieldName.Length > 0;
            DataRow[] vRows = m_Cube.CubeTable.Select("", vFieldName);
            DataRow vRow;
            vswCubeKey vKey;

            for (int r = 0; r < vRows.Length; r++)
            {
                vRow = vRows[r];

                if (Convert.IsDBNull(vRow[vFieldName]))
                    vRow[vFieldName] = "";

                if (vFlag_Display && Convert.IsDBNull(vRow[vDisplayFieldName]))
                    vRow[vDisplayFieldName] = "";

                if (vFirst || !IsSameValue(vPreviousValue, vRow[vFieldName]))
                {
                    vKey = new vswCubeKey();
                    vKey.Code = Convert.ToString(vRow[vFieldName]);
                    if (vFlag_Display)
                        vKey.Text = Convert.ToString(vRow[vDisplayFieldName]);
                    vList.Add(vKey);
                    vFirst = false;
                }
                vPreviousValue = vRow[vFieldName];
            }
            return vList;
        }
        // ----------------------------------------
        private bool IsValidKeyCombination(vswCubeKey p_Key0, vswCubeKey p_Key1, vswCubeKey p_Key2)
        // ----------------------------------------
        {
            if (m_Level[1].FieldName.StartsWith("") && m_Level[2].FieldName.StartsWith(""))
                return IsValidChildCode(p_Key1.Code, p_Key2.Code);

            if (m_Level[0].FieldName.StartsWith("") && m_Level[1].FieldName.StartsWith(""))
                return IsValidChildCode(p_Key0.Code, p_Key1.Code);

            return true;
        }
        // ----------------------------------------
        private static bool IsValidChildCode(string p_ParentCode, string p_ChildCode)
        // ----------------------------------------
        {
            if (p_ParentCode == "")
                return p_ChildCode == "" || p_ChildCode == "" || p_ChildCode == "";
            if (p_ParentCode == "")
                return p_ChildCode == "" || p_ChildCode == "" || p_ChildCode == "";
            if (p_ParentCode == "")
                return p_ChildCode == "" || p_ChildCode == "" || p_ChildCode == "";
            if (p_ParentCode == "")
                return p_ChildCode == "" || p_ChildCode == "" || p_ChildCode == "";
            return false;
        }
        // ----------------------------------------
        private bool IsSameValue(object p_Value1, object p_Value2)
        // ----------------------------------------
        {
            // DBNull equals DBNull and any blank value; otherwise the values compare as strings
            // with trailing spaces ignored. Example: "AB " and "AB" match, while " AB" and "AB" do
            // not.
            if (Convert.IsDBNull(p_Value1))
            {
                if (Convert.IsDBNull(p_Value2))
                    return true;
                return p_Value2.ToString().Trim().Length == 0;
            }

            if (Convert.IsDBNull(p_Value2))
                return p_Value1.ToString().Trim().Length == 0;

            return p_Value1.ToString().TrimEnd() == p_Value2.ToString().TrimEnd();
        }
        #endregion
    }
    
}
