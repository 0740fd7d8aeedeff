using ReflexClient.Common;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Media;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;

namespace ReflexClient.Controles.Cube
{
	/// <summary>
	/// Cube V5.0.
	/// </summary>
	public partial class vswCube
	{
		#region Constants.
		public const string ct_MeasureFieldName = "measure";
		public const string ct_DimensionColumnName = "dimension";
		public const string ct_NeutralCode = "*";
		public const string ct_Report_ColumAxis = "REPORT-COLUMNAXIS";
		public const string ct_Report_RowAxis = "REPORT-ROWAXIS";
		public const string ct_Report_SumCode = "REPORT-SUM";
		public const string ct_Report_CumCode = "REPORT-CUM";
		public const string ct_Level_SumCode = "LEVEL-SUM";
		public const string ct_Level_CumCode = "LEVEL-CUM";
		internal const int ct_StyleFontSize = 12;
		internal const string ct_ObligatoryRowCode = "<ObligatoryRow>";
		internal const int ct_StyleIndentationPixels = 6;
		internal const int ct_BreakPixelHeigh = 4;
		internal const int ct_LevelMaxWidth = 10;
		internal const int ct_MinStringLenghtCut = 256;
		internal const string ct_1SrtCalcColor = "#FFFFDC75";
		internal const string ct_2SrtCalcColor = "#FFFDEEC5";
		internal const string ct_PaleteCalcColor = "#FFFEFFB3";
		internal const string ct_PreSumColor = "#FFFFFFD1";
		internal const string ct_1CumColor = "#FF98CDFF";
		internal const string ct_2CumColor = "#FFAAE6FF";
		internal const string ct_PaletteCumColor = "#FFB5F5FF";
		internal const string ct_1BestColor = "#FF0000FF";
		internal const string ct_1WorstColor = "#FF278CFF";
		#endregion Constants.
		#region Events.
		/// <summary>
		/// Evénement lancé pour pouvoir interrompre le traitement.
		/// </summary>
		public event vswCubeBuildConfirmEventHandler BuildConfirm;
		/// <summary>
		/// Evénement lancé à chaque étape.
		/// </summary>
		public event vswCubeProcessingStepEventHandler ProcessingStep;
		#endregion Events.
		#region Declarations.
		#region Datas.
		/// <summary>
		/// La dataTable des données brutes.
		/// </summary>
		private DataTable _CubeRawTable;
		/// <summary>
		/// La dataTable de cube.
		/// </summary>
		private DataTable _CubeTable;
		/// <summary>
		/// La dataTable du rapport fini.
		/// </summary>
		private DataTable _ReportTable;
		private vswCubeAxis _AxisRow;
		private vswCubeAxis _AxisColumn;
		private vswCubeAxisLevel[] _RowLevels = new vswCubeAxisLevel[3];
		private vswCubeAxisLevel[] _ColLevels = new vswCubeAxisLevel[3];

		/// <summary>
		/// Les colonnes calculées.
		/// </summary>
		private List<vswCubeCalc> _CalcList;
		/// <summary>
		/// La liste des mesures.
		/// </summary>
		private List<vswCubeMeasure> _MeasureList;
		/// <summary>
		/// Le nom de la mesure primaire.
		/// </summary>
		private string _PrimaryMeasureCubeName;
		#endregion Datas.
		#region Build.
		#region Processing.
		/// <summary>
		/// La largeur d'une cellule.
		/// </summary>
		private int _CellWidth = 100;
		/// <summary>
		/// La hauteur d'une cellule.
		/// </summary>
		private int _CellHeight = 20;
		/// <summary>
		/// Le nombre maximum de cellules.
		/// </summary>
		private int _MaxCellsCount;
		private int _ColumnHeadersCount;
		private int _RowHeadersCount;
		private int _CubeWidth;
		private int _CubeHeight;
		#endregion Processing.
		#region Styles.
		private Color _SumForeColor;
		private Color _SumBackColor;
		private Color[] _PaletteCalcFontColor = new Color[11];
		private Color[] _NegativeColors = new Color[11];
		private Color[] _PositiveColors = new Color[11];
		private Color[] _PaletteCalcBackColor = new Color[11];
		#endregion Styles.
		#region Aspect.
		/// <summary>
		/// Titre.
		/// </summary>
		private vswCubeTitle _Title;
		/// <summary>
		/// Sous-Titre.
		/// </summary>
		private vswCubeTitle _SubTitle;
		/// <summary>
		/// Titre des axes.
		/// </summary>
		private vswCubeTitle _AxisTitle;
		/// <summary>
		/// Texte de cube vide.
		/// </summary>
		private vswCubeTitle _EmptyCubeText;
		#endregion Aspect.
		#region Elaboration du Cube.
		private int _VerticalMargin;
		private int _HorizontalMargin;
		private int _LevelMargin;
		private Rect _DrawArea;
		private Typeface _Typeface;
		private double _FontSize;
		private string _DateFieldName;
		private string _LastStepText = "";
		private vswCubeDate _CubeDate;
		/// <summary>
		/// Dimension pour les scores.
		/// </summary>
		private eCubeDimension _ScoreDimension;

		private eCubeDimension _ColorOrderDimension;
		/// <summary>
		/// Dimension pour les mesures (lue au sortir de la collection des mesures).
		/// </summary>
		private eCubeDimension _MeasureDimension;
		/// <summary>
		/// Visibilité des scores.
		/// </summary>
		private bool _ScoreVisible;
		/// <summary>
		/// Mise en évidence du rapport.
		/// </summary>
		private bool _Highlight;
		/// <summary>
		/// Type de mise en évidence.
		/// </summary>
		private eCubeHighlightType _HighlightType;
		/// <summary>
		/// Les Scores.
		/// </summary>
		private vswCubeScore _Score;
		#endregion Elaboration du Cube.
		#endregion Build.
		#region others.
		private string _InitStepMessage;
		private string _AxesStepMessage;
		private string _CubeStepMessage;
		private string _CalcStepMessage;
		private string _SortStepMessage;
		private string _DateAxisFilter;
		private string _Text2;
		private string _DataFilter;
		private string _SortString;
		/// <summary>
		/// ReportOK est vrai si le report n'a pas vide.
		/// </summary>
		private bool _ReportOK;
		/// <summary>
		/// ReportEmpty est vrai si le report est vide.
		/// </summary>
		private bool _ReportEmpty;
		/// <summary>
		/// NoDraw est vrai si on ne demande pas de trace.
		/// </summary>
		private bool _NoDraw;
		private bool _Option1;
		private bool _Option2;
		private bool _Option3;
		private int _Counter1;
		private int _Counter2;
		/// <summary>
		/// ErrorNumber est le numéro de l'erreur.
		/// </summary>
		private int _ErrorNumber;
		#endregion others.
		#endregion Declarations.
		#region Constructions.
		/// <summary>
		/// Constructeur explicite
		/// </summary>
		public vswCube()
		{
			_VerticalMargin = 7;
			_HorizontalMargin = 7;
			_LevelMargin = 7;
			_CalcList = new List<vswCubeCalc>();
			_MeasureList = new List<vswCubeMeasure>();
			_CubeDate = new vswCubeDate();
			_InitStepMessage = "";
			_AxesStepMessage = "";
			_CubeStepMessage = "";
			_CalcStepMessage = "";
			_SortStepMessage = "";
			Initialize();
			Clear();
		}
		#endregion Constructions.
		#region Read-Only Properties.

		public bool ReportOK { get { return _ReportOK; } }
		public bool ReportEmpty { get { return _ReportEmpty; } }
		public Typeface Typeface { get { return _Typeface; } set { _Typeface = value; } }
		public double FontSize { get { return _FontSize; } set { _FontSize = value; } }
		[Browsable(false)]
		public vswCubeDate CubeDate { get { return _CubeDate; } set { _CubeDate = value; } }
		[Browsable(false)]
		public int ErrorNumber { get { return _ErrorNumber; } }
		[Browsable(false)]
		public string PrimaryMeasureCubeName { get { return _PrimaryMeasureCubeName; } set { _PrimaryMeasureCubeName = value; } }
		#endregion Read-Only Properties.

		#region Properties.
		[Browsable(false)]
		public List<vswCubeMeasure> MeasureList { get { return _MeasureList; } }
		[Browsable(false)]
		public DataTable ReportTable { get { return _ReportTable; } }
		#region Processing.
		/// <summary>
		/// Largeur d'une cellule.
		/// </summary>
		[Category("Cellules Données")]
		[DefaultValue("")]
		[Description("Largeur d'une cellule.")]
		public int CellWidth { get { return _CellWidth; } set { _CellWidth = value; } }
		/// <summary>Marge ajoutée à la largeur d'un texte dans un niveau d'axe.</summary>
		public int LevelMargin { get { return _LevelMargin; } }
		/// <summary>
		/// Hauteur d'une cellule.
		/// </summary>
		[Category("Cellules Données")]
		[DefaultValue("")]
		[Description("Hauteur d'une cellule.")]
		public int CellHeight { get { return _CellHeight; } set { _CellHeight = value; } }
		/// <summary>
		/// Le nombre maximum de cellules.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Nombre maximum de cellules.")]
		public int MaxCellsCount { get { return _MaxCellsCount; } set { _MaxCellsCount = value; } }
		[Browsable(false)]
		internal int ColumnHeadersCount { get { return _ColumnHeadersCount; } }
		[Browsable(false)]
		internal int RowHeadersCount { get { return _RowHeadersCount; } }
		#endregion Processing.
		#region Styles.
		/// <summary>
		/// Couleur de texte du total général
		/// </summary>
		[Category("Cellules")]
		[DefaultValue("")]
		[Description("Couleur de texte du total général.")]
		public Color SumForeColor { get { return _SumForeColor; } set { _SumForeColor = value; } }
		/// <summary>
		/// Couleur de fond du total général
		/// </summary>
		[Category("Cellules")]
		[DefaultValue("")]
		[Description("Couleur de fond du total général.")]
		public Color SumBackColor { get { return _SumBackColor; } set { _SumBackColor = value; } }
		#endregion Styles.
		#region Aspect.
		/// <summary>
		/// Titre.
		/// </summary>
		[Browsable(false)]
		public vswCubeTitle Title { get { return _Title; } set { _Title = value; } }
		/// <summary>
		/// Sous-Titre.
		/// </summary>
		[Browsable(false)]
		public vswCubeTitle SubTitle { get { return _SubTitle; } set { _SubTitle = value; } }
		/// <summary>
		/// Titre de l'axe.
		/// </summary>
		[Browsable(false)]
		public vswCubeTitle AxisTitle { get { return _AxisTitle; } set { _AxisTitle = value; } }
		/// <summary>
		/// Texte de cube vide.
		/// </summary>
		[Browsable(false)]
		public vswCubeTitle EmptyCubeText { get { return _EmptyCubeText; } set { _EmptyCubeText = value; } }
		/// <summary>
		/// Marge en haut et en bas du rapport.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("7")]
		[Description("Marge en haut et en bas du rapport.")]
		public int VerticalMargin { get { return _VerticalMargin; } set { _VerticalMargin = value < 7 ? 7 : value; } }
		/// <summary>
		/// Marge é gauche et é droite du rapport.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("7")]
		[Description("Marge é gauche et é droite du rapport.")]
		public int HorizontalMargin { get { return _HorizontalMargin; } set { _HorizontalMargin = value < 7 ? 7 : value; } }
		#endregion Aspect.
		#region Elaboration du Cube.
		/// <summary>
		/// DataTable des données brutes (le cube).
		/// </summary>
		[Category("Cube")]
		[DefaultValue("5")]
		[Description("DataTable des données brutes (le cube).")]
		public DataTable CubeTable
		{
			get
			{
				return _CubeRawTable;
			}
			set
			{
				if (value != null)
				{
					_CubeRawTable = value.Copy();
				}
			}
		}
		/// <summary>
		/// Axe des Colonnes.
		/// </summary>
		[Browsable(false)]
		public vswCubeAxis ColumnAxis { get { return _AxisColumn; } }
		/// <summary>
		/// Axe des Lignes.
		/// </summary>
		[Browsable(false)]
		public vswCubeAxis RowAxis { get { return _AxisRow; } }

		[Browsable(false)]
		public vswCubeAxisLevel[] ColumnAxisLevel
		{
			get
			{
				return _ColLevels;
			}
		}
		[Browsable(false)]
		public vswCubeAxisLevel[] RowAxisLevel
		{
			get
			{
				return _RowLevels;
			}
		}
		/// <summary>
		/// Les niveaux de l'axe-colonnes.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Colonne sur axe-colonnes, niveau 1.")]
		public vswCubeAxisLevel ColumnLevel0
		{ 
			get
			{
				return _ColLevels[0];
			}
			set
			{
				_ColLevels[0] = value;
			}
		}

		[Category("Cube")]
		[DefaultValue("")]
		[Description("Colonne sur axe-colonnes, niveau 2.")]
		public vswCubeAxisLevel ColumnLevel1
		{
			get
			{
				return _ColLevels[1];
			}
			set
			{
				_ColLevels[1] = value;
			}
		}
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Colonne sur axe-colonnes, niveau 3.")]
		public vswCubeAxisLevel ColumnLevel2
		{
			get
			{
				return _ColLevels[2];
			}
			set
			{
				_ColLevels[2] = value;
			}
		}
		/// <summary>
		/// Les niveaux de l'axe-lignes.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Colonne sur axe-lignes, niveau 1.")]
		public vswCubeAxisLevel RowLevel0
		{
			get
			{
				return _RowLevels[0];
			}
			set
			{
				_RowLevels[0] = value;
			}
		}
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Colonne sur axe-lignes, niveau 2.")]
		public vswCubeAxisLevel RowLevel1
		{
			get
			{
				return _RowLevels[1];
			}
			set
			{
				_RowLevels[1] = value;
			}
		}
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Colonne sur axe-lignes, niveau 3.")]
		public vswCubeAxisLevel RowLevel2
		{
			get
			{
				return _RowLevels[2];
			}
			set
			{
				_RowLevels[2] = value;
			}
		}
		/// <summary>
		/// Champ de la Date.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Nom de la colonne 'Date'.")]
		public string DateFieldName { get { return _DateFieldName; } set { _DateFieldName = value.Trim(); } }
		/// <summary>
		/// Dimension pour les scores.
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Dimension pour les scores.")]
		public eCubeDimension ScoreDimension { get { return _ScoreDimension; } set { _ScoreDimension = value; } }
		/// <summary>
		/// Dimension pour les reperages.
		/// </summary>
		public eCubeDimension ColorOrderDimension { get { return _ColorOrderDimension; } set { _ColorOrderDimension = value; } }
		/// <summary>
		/// Définit si les scores sont visibles (hors colonnes calculées).
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Définit si les scores sont visibles (hors colonnes calculées).")]
		public bool ScoreVisible { get { return _ScoreVisible; } set { _ScoreVisible = value; } }
		/// <summary>
		/// Définit si la mise en évidence est activée (hors lignes de total).
		/// </summary>
		[Category("Cube")]
		[DefaultValue("")]
		[Description("Définit si la mise en évidence est activée (hors lignes de total).")]
		public bool Highlight { get { return _Highlight; } set { _Highlight = value; } }
		/// <summary>
		/// Type de mise en évidence.
		/// </summary>
		[Category("Cube")]
		[DefaultValue(eCubeHighlightType.None)]
		[Description("Type de mise en évidence.")]
		public eCubeHighlightType HighlightType { get { return _HighlightType; } set { _HighlightType = value; } }
		/// <summary>
		/// Score
		/// </summary>
		[Browsable(false)]
		public vswCubeScore Score { get { return _Score; } set { _Score = value; } }
		[Browsable(false)]
		public int CubeWidth { get { return _CubeWidth; } }
		[Browsable(false)]
		public int CubeHeight { get { return _CubeHeight; } }
        #endregion Elaboration du Cube.
        #region Messages.
        [Category("Messages")]
		[DefaultValue("")]
		[Description("Message d'attente : Initialisation.")]
		public string InitStepMessage { get { return _InitStepMessage; } set { _InitStepMessage = value; } }
		[Browsable(false)]
		public string AxesStepMessage { get { return _AxesStepMessage; } set { _AxesStepMessage = value; } }
		[Browsable(false)]
		public string CubeStepMessage { get { return _CubeStepMessage; } set { _CubeStepMessage = value; } }
		[Browsable(false)]
		public string CalcStepMessage { get { return _CalcStepMessage; } set { _CalcStepMessage = value; } }
		[Browsable(false)]
		public string SortStepMessage { get { return _SortStepMessage; } set { _SortStepMessage = value; } }
		#endregion Messages.
		#region Options.
		[Browsable(false)]
		public bool NoDraw { get { return _NoDraw; } }
		#endregion Options.
		#region Services.
		[Browsable(false)]
		public ReflexClient.Common.eCubeDimension MeasureDimension
		{
			get
			{
				return _MeasureDimension;
			}
		}
		#endregion Services.
		#endregion Properties.
		#region Events RaisePropagator.
		#endregion Events RaisePropagator.
		#region Add_.
		/// <summary>
		/// Ajout de la colonne 'Measure' à la DataTable.
		/// </summary>
		private void Add_MeasureFieldColumn()
		{
			if (_CubeRawTable == null)
				return;
			DataColumn YColumn;
			//
			// 1. Add Measure column.
			YColumn = new DataColumn(ct_MeasureFieldName, Type.GetType("System.Int16"));
			var YMeasureFieldIndex = Convert.ToInt16((int)eCubeDimension.cd_0); // Mesure primaire
			//
			_CubeRawTable.Columns.Add(YColumn);
			// 2. Renseigne la colonne.
			foreach (DataRow YRow in _CubeRawTable.Rows)
				YRow[YColumn] = YMeasureFieldIndex;
		}
		#endregion Add_.
	}
}
