/*
 * Holds one chart's settings: an id, a flag to ignore others, two measure names, two axis
 * descriptors, and six boolean display options. The properties are plain pass-throughs with no
 * checks. The constructor sets strings to empty, all flags to false, and creates both axes, so
 * Axe_Abscisse and Axe_Detaille are not null until a caller assigns one. Each axis decodes its own
 * Code into a dimension, category index and measure flag.
 */
namespace ReflexClient.Common
{
	public class claXMLCubeConfigGraphique
	{
		private int m_Id_Graphique;
		private bool m_IgnorerAutres;
		private string m_Mesure1;
		private string m_Mesure2;
		private claXMLCubeAxeGraphique m_Axe_Abscisse;
		private claXMLCubeAxeGraphique m_Axe_Detaille;

		private bool m_chk_Graph_Interpol;
		private bool m_chk_Graph_Etiquettes;
		private bool m_chk_Graph_EtiquettesDetail;
		private bool m_chk_Graph_Total;
		private bool m_chk_Graph_Groupement;
		private bool m_chk_Graph_Pourcentages;

		public int Id_Graphique
		{
			get { return m_Id_Graphique; }
			set { m_Id_Graphique = value; }
		}

		public bool IgnorerAutres
		{
			get { return m_IgnorerAutres; }
			set { m_IgnorerAutres = value; }
		}
		public string Mesure1
		{
			get { return m_Mesure1; }
			set { m_Mesure1 = value; }
		}
		public string Mesure2
		{
			get { return m_Mesure2; }
			set { m_Mesure2 = value; }
		}

		public claXMLCubeAxeGraphique Axe_Abscisse 
		{
			get { return m_Axe_Abscisse; }
			// The setter accepts null, which replaces the axis object created by the constructor.
			set { m_Axe_Abscisse = value; }
		}
		public claXMLCubeAxeGraphique Axe_Detaille 
		{
			get { return m_Axe_Detaille; }
			set { m_Axe_Detaille = value; }
		}


		public bool chk_Graph_Interpol
		{
			get { return m_chk_Graph_Interpol; }
			set { m_chk_Graph_Interpol = value; }
		}

		public bool chk_Graph_Etiquettes
		{
			get { return m_chk_Graph_Etiquettes; }
			set { m_chk_Graph_Etiquettes = value; }
		}

		public bool chk_Graph_EtiquettesDetail
		{
			get { return m_chk_Graph_EtiquettesDetail; }
			set { m_chk_Graph_EtiquettesDetail = value; }
		}

		public bool chk_Graph_Total
		{
			get { return m_chk_Graph_Total; }
			set { m_chk_Graph_Total = value; }
		}

		public bool chk_Graph_Groupement
		{
			get { return m_chk_Graph_Groupement; }
			set { m_chk_Graph_Groupement = value; }
		}

		public bool chk_Graph_Pourcentages
		{
			get { return m_chk_Graph_Pourcentages; }
			set { m_chk_Graph_Pourcentages = value; }
		}
		public claXMLCubeConfigGraphique()
		{
			this.Id_Graphique = 0;
			this.IgnorerAutres = false;
			// Measure names start as empty strings, not null.
			this.Mesure1 = "";
			this.Mesure2 = "";
			// Each configuration gets its own axis objects. Their Code starts empty, so
			// CubeDimension reports None and CatIndex returns 0.
			this.Axe_Abscisse = new  claXMLCubeAxeGraphique();
			this.Axe_Detaille = new claXMLCubeAxeGraphique();

			this.chk_Graph_Interpol = false;
			this.chk_Graph_Etiquettes = false;
			this.chk_Graph_EtiquettesDetail = false;
			this.chk_Graph_Total = false;
			this.chk_Graph_Groupement = false;
			this.chk_Graph_Pourcentages = false;
		}
	}
}
