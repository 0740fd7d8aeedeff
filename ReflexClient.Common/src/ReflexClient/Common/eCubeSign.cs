/*
 * Six sign styles take values zero to five, followed by alias names.
 */
namespace ReflexClient.Common
{
	public enum eCubeSign
	{
		cs_Normal,
		Minus,
		Parentheses,
		ParentheseAndSign,
		Red,
		NegativeParenRed,
		/// <summary>
		/// Auto, AucunSigne and Toujours all equal cs_Normal, zero, so they compare equal.
		/// </summary>
		Auto = cs_Normal,
		AucunSigne = cs_Normal,
		Toujours = cs_Normal,
		SeulementSigneMoins = Minus,
		cmToutesNegatives = Minus,
		ForceNegative = Minus,
		Show_Always = Minus,
		NegativeParen = Parentheses,
		SignesPlusEtMoins = ParentheseAndSign,
	}
}
