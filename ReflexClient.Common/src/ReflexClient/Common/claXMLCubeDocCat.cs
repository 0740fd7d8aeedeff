/*
 * Describes one category field of a cube document: its name, sum, score and highlight flags, a
 * sort name and order, and a gap that defaults to 1. Four read-only checks derive from FieldName.
 * IsFilled tests for a non-empty name. The other three compare the name with fixed texts obtained
 * from k.dai, either as a whole or by the start of its lowercase form.
 */
namespace ReflexClient.Common
{
	public class claXMLCubeDocCat
	{
		private string fieldName;

		private bool chkSum;

		private bool chkScore;

		private bool chkHighlight;

		private string cboSortName;

		private int cboSortOrder;

		private short gap;

		public string FieldName
		{
			get
			{
				return fieldName;
			}
			set
			{
				fieldName = value;
			}
		}

		public bool chk_Sum
		{
			get
			{
				return chkSum;
			}
			set
			{
				chkSum = value;
			}
		}

		public bool chk_Score
		{
			get
			{
				return chkScore;
			}
			set
			{
				chkScore = value;
			}
		}

		public bool chk_Highlight
		{
			get
			{
				return chkHighlight;
			}
			set
			{
				chkHighlight = value;
			}
		}

		public string cbo_SortName
		{
			get
			{
				return cboSortName;
			}
			set
			{
				cboSortName = value;
			}
		}

		public int cbo_SortOrder
		{
			get
			{
				return cboSortOrder;
			}
			set
			{
				cboSortOrder = value;
			}
		}

		public short Gap
		{
			get
			{
				return gap;
			}
			set
			{
				gap = value;
			}
		}

		public bool IsFilled
		{
			get
			{
				return !string.IsNullOrEmpty(FieldName);
			}
		}

		public bool IsMeasureField
		{
			get
			{
				return FieldName == k.dai("", 57926);
			}
		}

		public bool IsDateField
		{
			get
			{
				// Calls ToLower on FieldName, so a null name throws NullReferenceException here
				// and in IsGapField. On a null name IsFilled returns false and IsMeasureField only
				// compares.
				return FieldName.ToLower().StartsWith(k.dai("", 59002));
			}
		}

		public bool IsGapField
		{
			get
			{
				return FieldName.ToLower().StartsWith(k.dai("", 62840));
			}
		}

		public claXMLCubeDocCat()
		{
			FieldName = "";
			chk_Sum = false;
			chk_Score = false;
			chk_Highlight = false;
			cbo_SortName = "";
			cbo_SortOrder = 0;
			Gap = 1;
		}
	}
}
