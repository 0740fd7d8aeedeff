namespace ReflexClient.Views
{
	/// <summary>
	/// Logique d'interaction pour PageAccueilView.xaml
	/// </summary>
	public partial class PageAccueilView : System.Windows.Controls.UserControl
	{
		public PageAccueilView()
		{
			InitializeComponent();
		}
	}
}
