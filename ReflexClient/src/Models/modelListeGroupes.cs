namespace ReflexClient.Models
{
	/// <summary>
	/// Model d'une liste de groupes.
	/// </summary>
	public class modelListeGroupes : modelListeBase
	{
		public modelListeGroupes()
		{
			this._back_Config = new modelListeGroupesConfig();
		}

		/// <summary>
		/// Configuration spécifique à une liste de groupes.
		/// </summary>
		[NoChangeControl()]
		public modelListeGroupesConfig Config { get { return ((modelListeGroupesConfig)(this._back_Config)); } set { this.SetProperty<modelListeConfigBase>(ref this._back_Config, value); } }

		public new void AcceptChanges()
		{
			base.AcceptChanges();
			this.Config.AcceptChanges();
		}
	}
}
