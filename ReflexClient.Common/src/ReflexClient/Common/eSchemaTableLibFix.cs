/*
 * Short-backed values start at 256 and count up, so statuttache is 261.
 */
namespace ReflexClient.Common
{
	public enum eSchemaTableLibFix : short
	{
		typerelation = 256,
		etatopport,
		potentiel,
		priorite,
		statutgeocod,
		statuttache,
	}
}
