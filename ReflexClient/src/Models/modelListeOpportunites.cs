namespace ReflexClient.Models
{
	/// <summary>
	/// Model d'une liste d'opportunités.
	/// </summary>
	public class modelListeOpportunites : modelListeBase
	{
		public modelListeOpportunites()
		{
			this._back_Config = new modelListeOpportunitesConfig();
		}

		/// <summary>
		/// Configuration spécifique à une liste d'opportunités.
		/// </summary>
		[NoChangeControl()]
		public modelListeOpportunitesConfig Config { get { return ((modelListeOpportunitesConfig)(this._back_Config)); } set { this.SetProperty<modelListeConfigBase>(ref this._back_Config, value); } }

		public new void AcceptChanges()
		{
			base.AcceptChanges();
			this.Config.AcceptChanges();
		}
	}
}
