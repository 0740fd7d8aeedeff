/*
 * Represents a selectable list item identified either by an integer id or by a string code, with a
 * display text (Libelle) and a checked flag. Instances sort by code when either side has a
 * non-blank code and by id otherwise, and they display as their Libelle.
 */
using System;

namespace ReflexClient.Common
{
	public class claElement : IComparable
	{

		#region Private data

		private int m_Id;
		private string m_Code;
		private string m_Libelle;
		private bool m_Checked;

		#endregion Private data

		#region Constructors / Destructors

		public claElement()
		{
			this.m_Id = 0;
			this.Libelle = string.Empty;
			this.Code = string.Empty;
			this.Checked = false;
		}

		public claElement(int p_Id, string p_Libelle, bool p_Checked = false)
		{
			this.m_Id = p_Id;
			this.Libelle = p_Libelle;
			this.Code = string.Empty;
			this.Checked = p_Checked;
		}

		public claElement(string p_Code, string p_Libelle, bool p_Checked = false)
		{
			this.m_Id = 0;
			this.Code = p_Code;
			this.Checked = p_Checked;
			this.Libelle = p_Libelle;
		}

		#endregion Constructors / Destructors

		#region Public Properties

		public int Id
		{
			get
			{
				return this.m_Id;
			}
		}

		public string Code
		{
			get
			{
				return this.m_Code;
			}
			set
			{
				this.m_Code = value;
			}
		}

		public string Libelle
		{
			get
			{
				return this.m_Libelle;
			}
			set
			{
				this.m_Libelle = value;
			}
		}

		public bool Checked
		{
			get
			{
				return this.m_Checked;
			}
			set
			{
				this.m_Checked = value;
			}
		}

		#endregion Public Properties

		#region Public methods

		public override string ToString()
		{
			return this.m_Libelle;
		}

		/// <summary>
		/// When either element has a non-blank code, the codes decide with a culture-aware compare,
		/// so "" sorts before "B" even if the ids say otherwise. Only when both codes are blank
		/// does Id decide, so Id 3 against Id 7 gives -1. A null or non-claElement argument throws
		/// ArgumentException.
		/// </summary>
		public int CompareTo(object obj)
		{
			claElement other = obj as claElement;
			if (other != null)
			{
				if (!string.IsNullOrWhiteSpace(this.Code) || !string.IsNullOrWhiteSpace(other.Code))
				{
					return string.Compare(this.Code, other.Code, StringComparison.CurrentCulture);
				}
				if (this.Id < other.Id)
				{
					return -1;
				}
				if (this.Id > other.Id)
				{
					return 1;
				}
				return 0;
			}
			throw new ArgumentException("Object is not a claElement");
		}

		/// <summary>
		/// Code is set after the constructor call because the int-id constructor resets it to an
		/// empty string.
		/// </summary>
		public claElement Clone()
		{
			return new claElement(this.m_Id, this.m_Libelle, this.m_Checked)
			{
				Code = this.m_Code
			};
		}

		#endregion Public methods

	}
}
