/*
 * Byte-backed; Production is one, so the default value zero has no name.
 */
namespace ReflexClient.Common
{
	public enum eEnvironnement : byte
	{
		Production = 1,
	}
}
