using System.Windows;
using System.Windows.Media;

namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// The sort marks under a column header: the sort of each of the three levels (0 none, 1
    /// ascending, -1 descending) and the rectangle they are drawn in (vswCubeRenderer).
    /// </summary>
    public class vswCubeSortArrows
    {
        private sbyte[] m_LevelSort = new sbyte[] { 0, 0, 0 };
        private Rect m_Rect = new Rect(0, 0, 0, 0);
        private int m_NbLevels = 0;

        public vswCubeSortArrows()
        {
        }

        public sbyte[] LevelSort { get { return m_LevelSort; } set { m_LevelSort = value; } }
        public Rect Rect { get { return m_Rect; } set { m_Rect = value; } }
        public int NbLevels { get { return m_NbLevels; } set { m_NbLevels = value; } }
        public Typeface Typeface { get; set; }
        public double FontSize { get; set; }
    }
}
