/*
 * Four values zero to three; the four later names alias Value or Percent.
 */
namespace ReflexClient.Common
{
	public enum eCubeEcart
	{
		Aucun,
		Value,
		Percent,
		ValueAndPercent,
		VariationValeur = Value,
		Absolu = Value,
		VariationPourcentage = Percent,
		Pourcentage = Percent,
	}
}
