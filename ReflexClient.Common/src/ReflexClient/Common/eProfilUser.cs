/*
 * Short-backed with one member, Administrator, which is zero and therefore the default.
 */
namespace ReflexClient.Common
{
	public enum eProfilUser : short
	{
		Administrator,
	}
}
