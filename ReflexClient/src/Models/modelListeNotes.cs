namespace ReflexClient.Models
{
	/// <summary>
	/// Model d'une liste de notes.
	/// </summary>
	public class modelListeNotes : modelListeBase
	{
		public modelListeNotes()
		{
			this._back_Config = new modelListeNotesConfig();
		}

		/// <summary>
		/// Configuration spécifique à une liste de notes.
		/// </summary>
		[NoChangeControl()]
		public modelListeNotesConfig Config { get { return ((modelListeNotesConfig)(this._back_Config)); } set { this.SetProperty<modelListeConfigBase>(ref this._back_Config, value); } }

		public new void AcceptChanges()
		{
			base.AcceptChanges();
			this.Config.AcceptChanges();
		}
	}
}
