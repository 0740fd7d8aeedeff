/*
 * Extends the list element with a city, a group id and a group label.
 */
namespace ReflexClient.Common
{

	public class claElementSociete : claElement
	{

		#region Private data

		private string m_Ville;
		private int m_Id_groupe;
		private string m_Lib_groupe;

		#endregion

		/// <summary>
		/// Unlike the other constructor, this one leaves Lib_groupe null. Id_groupe stays at its
		/// default of 0.
		/// </summary>
		public claElementSociete() : base()
		{
			this.Ville = string.Empty;
		}

		public claElementSociete(int p_Id, string p_Libelle, bool p_Checked = false) : base(p_Id, p_Libelle, p_Checked)
		{
			this.Ville = string.Empty;
			this.Lib_groupe = string.Empty;
			this.Id_groupe = 0;
		}

		public string Ville
		{
			get
			{
				return this.m_Ville;
			}
			set
			{
				this.m_Ville = value;
			}
		}

		public int Id_groupe
		{
			get
			{
				return this.m_Id_groupe;
			}
			set
			{
				this.m_Id_groupe = value;
			}
		}

		public string Lib_groupe
		{
			get
			{
				return this.m_Lib_groupe;
			}
			set
			{
				this.m_Lib_groupe = value;
			}
		}
	}

}
