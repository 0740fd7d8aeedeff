/*
 * Checks and decodes a short chart axis code. The Code setter keeps a value only if it is c or l,
 * then digits, then D or M; anything else, including null, is stored as empty. The getters read
 * the stored code: the first letter selects the row or column axis, the second character gives the
 * category index, and the third tells whether it is a measure.
 */
using System;
using System.Text.RegularExpressions;

namespace ReflexClient.Common
{
	public class claXMLCubeAxeGraphique
	{
		private Regex l_oRegex;
		private string m_Code = "";

		public claXMLCubeAxeGraphique()
		{
			l_oRegex = new System.Text.RegularExpressions.Regex("^[cl]\\d+[DM]$");
			this.m_Code = string.Empty;
		}
		public void Clear()
		{
			this.m_Code = string.Empty;
		}

		public string Code
		{
			get { return m_Code; }
			set	
			{
				// Null and non-matching input both end as empty, so the getters never see null.
				if (String.IsNullOrEmpty(value))
				{
					m_Code = string.Empty;
				}
				else if (l_oRegex.IsMatch(value) == true)
				{
					m_Code = value;
				}
				else
				{
							m_Code = string.Empty;
				}
			}
		}

		public eCubeDimension CubeDimension
		{
			get {
					if (String.IsNullOrEmpty(m_Code))
					{
						return eCubeDimension.None;
					}
					else if (m_Code.Substring(0, 1) == "l")
					{
						return eCubeDimension.RowAxis;
					}
					else
					{
						return eCubeDimension.ColumnAxis;
					}
				}
		}
		public int CatIndex
		{
			get
			{
				if (m_Code.Length < 2)
				{
					return 0;
				}
				else
				{
					// Reads only the one character after the axis letter; for "l2D" this yields 2.
					return int.Parse(m_Code[1].ToString());
				}
			}
		}
		public bool IsMeasure
		{
			get {
				if (m_Code.Length < 3)
				{
					return false;
				}
				return  m_Code[2] == 'M';
			}
		}
	}
}
