namespace ReflexClient.Models
{
	/// <summary>
	/// Model d'une liste d'annonces.
	/// </summary>
	public class modelListeAnnonces : modelListeBase
	{
		public modelListeAnnonces()
		{
			this._back_Config = new modelListeAnnoncesConfig();
		}

		/// <summary>
		/// Configuration spécifique à une liste d'annonces.
		/// </summary>
		[NoChangeControl()]
		public modelListeAnnoncesConfig Config { get { return ((modelListeAnnoncesConfig)(this._back_Config)); } set { this.SetProperty<modelListeConfigBase>(ref this._back_Config, value); } }

		public new void AcceptChanges()
		{
			base.AcceptChanges();
			this.Config.AcceptChanges();
		}
	}
}
