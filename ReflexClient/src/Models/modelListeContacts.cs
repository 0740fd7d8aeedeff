namespace ReflexClient.Models
{
	/// <summary>
	/// Model d'une liste de contacts.
	/// </summary>
	public class modelListeContacts : modelListeBase
	{
		public modelListeContacts()
		{
			this._back_Config = new modelListeContactsConfig();
		}

		/// <summary>
		/// Configuration spécifique à une liste de contacts.
		/// </summary>
		[NoChangeControl()]
		public modelListeContactsConfig Config { get { return ((modelListeContactsConfig)(this._back_Config)); } set { this.SetProperty<modelListeConfigBase>(ref this._back_Config, value); } }

		public new void AcceptChanges()
		{
			base.AcceptChanges();
			this.Config.AcceptChanges();
		}
	}
}
