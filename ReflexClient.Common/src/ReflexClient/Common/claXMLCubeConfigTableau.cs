/*
 * Holds the settings of one cube table as plain state: a time axis name, default and score
 * measures, three row limits, cell width and font sizes, a reference year and date, four score
 * progression thresholds, and a complement SQL filter text with its on/off flag. Each public
 * property reads and writes its private field directly, with no check, so null strings, negative
 * sizes or out-of-order thresholds are kept as given. Defaults are set only in the constructor.
 * The public parameterless constructor and public read/write properties give the shape
 * XmlSerializer needs to rebuild an instance.
 */
using ReflexClient.Common;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
	public class claXMLCubeConfigTableau
	{
		/// <summary>
		/// Starts as an empty string rather than null, as do DefaultMeasure, ScoreMeasure and
		/// Filtre_ComplementSQL.
		/// </summary>
		private string axeTemporelName;

		private int numerotationJours;

		private string defaultMeasure;

		private string scoreMeasure;

		/// <summary>
		/// Row limiting comes in three parallel sets: unsuffixed, _1 and _2. Each set is a flag
		/// plus a count, and the constructor turns the flag off and sets the count to 50. Only the
		/// first two sets have a DecomposerAutres flag.
		/// </summary>
		private bool limiterLignes;

		private int limiteNbLignes;

		private bool decomposerAutres;

		private bool limiterLignes1;

		private int limiteNbLignes1;

		private bool decomposerAutres1;

		private bool limiterLignes2;

		private int limiteNbLignes2;

		/// <summary>
		/// The constructor does not assign this field, so it starts false from the field default.
		/// CacherUnites is set to false explicitly.
		/// </summary>
		private bool cacherDevises;

		private bool cacherUnites;

		private bool classement;

		private bool colorisationBarres;

		private int exerciceMois;

		/// <summary>
		/// CellWidth and the three font sizes all default to -1. The font sizes are short, so they
		/// hold only -32768 to 32767.
		/// </summary>
		private int cellWidth;

		private short titleFontSize;

		private short columnAxisFontSize;

		private short cellFontSize;

		private bool anneeRefForcee;

		/// <summary>
		/// AnneeRef keeps its value whatever AnneeRef_Forcee says, since neither property reads the
		/// other.
		/// </summary>
		private int anneeRef;

		private int dateRefChoix;

		private int dateRefNombre;

		/// <summary>
		/// Defaults to DateTime.MinValue, as a DateTime field cannot be null. DateRef_Choix and
		/// DateRef_Nombre default to 0.
		/// </summary>
		private DateTime dateRefDate;

		private bool scoreCompAnnee;

		/// <summary>
		/// The four thresholds default to -15, -5, 5 and 15, rising in that order. The setters do
		/// not enforce any order.
		/// </summary>
		private int scoreProgression2;

		private int scoreProgression3;

		private int scoreProgression4;

		private int scoreProgression5;

		/// <summary>
		/// Defaults to true while the filter text defaults to empty, so a new instance has the
		/// complement switched on with no text.
		/// </summary>
		private bool activerComplementSQL;

		private string filtreComplementSQL;

		public string AxeTemporelName
		{
			get
			{
				return axeTemporelName;
			}
			set
			{
				axeTemporelName = value;
			}
		}

		public int Numerotation_Jours
		{
			get
			{
				return numerotationJours;
			}
			set
			{
				numerotationJours = value;
			}
		}

		public string DefaultMeasure
		{
			get
			{
				return defaultMeasure;
			}
			set
			{
				defaultMeasure = value;
			}
		}

		public string ScoreMeasure
		{
			get
			{
				return scoreMeasure;
			}
			set
			{
				scoreMeasure = value;
			}
		}

		public bool LimiterLignes
		{
			get
			{
				return limiterLignes;
			}
			set
			{
				limiterLignes = value;
			}
		}

		public int Limite_NbLignes
		{
			get
			{
				return limiteNbLignes;
			}
			set
			{
				limiteNbLignes = value;
			}
		}

		public bool DecomposerAutres
		{
			get
			{
				return decomposerAutres;
			}
			set
			{
				decomposerAutres = value;
			}
		}

		public bool LimiterLignes_1
		{
			get
			{
				return limiterLignes1;
			}
			set
			{
				limiterLignes1 = value;
			}
		}

		public int Limite_NbLignes_1
		{
			get
			{
				return limiteNbLignes1;
			}
			set
			{
				limiteNbLignes1 = value;
			}
		}

		public bool DecomposerAutres_1
		{
			get
			{
				return decomposerAutres1;
			}
			set
			{
				decomposerAutres1 = value;
			}
		}

		public bool LimiterLignes_2
		{
			get
			{
				return limiterLignes2;
			}
			set
			{
				limiterLignes2 = value;
			}
		}

		public int Limite_NbLignes_2
		{
			get
			{
				return limiteNbLignes2;
			}
			set
			{
				limiteNbLignes2 = value;
			}
		}

		public bool CacherDevises
		{
			get
			{
				return cacherDevises;
			}
			set
			{
				cacherDevises = value;
			}
		}

		public bool CacherUnites
		{
			get
			{
				return cacherUnites;
			}
			set
			{
				cacherUnites = value;
			}
		}

		public bool Classement
		{
			get
			{
				return classement;
			}
			set
			{
				classement = value;
			}
		}

		public bool ColorisationBarres
		{
			get
			{
				return colorisationBarres;
			}
			set
			{
				colorisationBarres = value;
			}
		}

		public int Exercice_Mois
		{
			get
			{
				return exerciceMois;
			}
			set
			{
				exerciceMois = value;
			}
		}

		public int CellWidth
		{
 			get
 			{
 				return cellWidth;
 			}
 			set
 			{
 				cellWidth = value;
 			}
 		}

		public short TitleFontSize
		{
			get
			{
				return titleFontSize;
			}
			set
			{
				titleFontSize = value;
			}
		}

		public short ColumnAxisFontSize
		{
			get
			{
				return columnAxisFontSize;
			}
			set
			{
				columnAxisFontSize = value;
			}
		}

		public short CellFontSize
		{
			get
			{
				return cellFontSize;
			}
			set
			{
				cellFontSize = value;
			}
		}

		public bool AnneeRef_Forcee
		{
			get
			{
				return anneeRefForcee;
			}
			set
			{
				anneeRefForcee = value;
			}
		}

		public int AnneeRef
		{
			get
			{
				return anneeRef;
			}
			set
			{
				anneeRef = value;
			}
		}

		public int DateRef_Choix
		{
			get
			{
				return dateRefChoix;
			}
			set
			{
				dateRefChoix = value;
			}
		}

		public int DateRef_Nombre
		{
			get
			{
				return dateRefNombre;
			}
			set
			{
				dateRefNombre = value;
			}
		}

		public DateTime DateRef_Date
		{
			get
			{
				return dateRefDate;
			}
			set
			{
				dateRefDate = value;
			}
		}

		public bool Score_CompAnnee
		{
			get
			{
				return scoreCompAnnee;
			}
			set
			{
				scoreCompAnnee = value;
			}
		}

		public int Score_Progression2
		{
			get
			{
				return scoreProgression2;
			}
			set
			{
				scoreProgression2 = value;
			}
		}

		public int Score_Progression3
		{
			get
			{
				return scoreProgression3;
			}
			set
			{
				scoreProgression3 = value;
			}
		}

		public int Score_Progression4
		{
			get
			{
				return scoreProgression4;
			}
			set
			{
				scoreProgression4 = value;
			}
		}

		public int Score_Progression5
		{
			get
			{
				return scoreProgression5;
			}
			set
			{
				scoreProgression5 = value;
			}
		}

		public bool Activer_ComplementSQL
		{
			get
			{
				return activerComplementSQL;
			}
			set
			{
				activerComplementSQL = value;
			}
		}

		public string Filtre_ComplementSQL
		{
			get
			{
				return filtreComplementSQL;
			}
			set
			{
				filtreComplementSQL = value;
			}
		}

		/// <summary>
		/// The order of these assignments does not matter, as no setter reads another property.
		/// Because they go through the properties rather than the fields, any logic put in a setter
		/// also runs for the defaults.
		/// </summary>
		public claXMLCubeConfigTableau()
		{
			AxeTemporelName = "";
			DefaultMeasure = "";
			Exercice_Mois = 0;
			CellWidth = -1;
			TitleFontSize = -1;
			ColumnAxisFontSize = -1;
			CellFontSize = -1;
			Numerotation_Jours = 1;
			ScoreMeasure = "";
			Classement = false;
			LimiterLignes = false;
			Limite_NbLignes = 50;
			DecomposerAutres = false;
			LimiterLignes_1 = false;
			Limite_NbLignes_1 = 50;
			DecomposerAutres_1 = false;
			LimiterLignes_2 = false;
			Limite_NbLignes_2 = 50;
			CacherUnites = false;
			ColorisationBarres = false;
			AnneeRef_Forcee = false;
			AnneeRef = 0;
			DateRef_Choix = 0;
			DateRef_Nombre = 0;
			DateRef_Date = DateTime.MinValue;
			Score_CompAnnee = false;
			Score_Progression2 = -15;
			Score_Progression3 = -5;
			Score_Progression4 = 5;
			Score_Progression5 = 15;
			Activer_ComplementSQL = true;
			Filtre_ComplementSQL = "";
		}
	}
}
