namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration des propriétés de la liste des relations qui ont en commun 0 ou n switchs de type de relation.
	/// </summary>
	public class modelListeContactsConfig : modelListeConfigSwitchsTypeRelation
	{
		public modelListeContactsConfig()
		{
		}
	}
}
