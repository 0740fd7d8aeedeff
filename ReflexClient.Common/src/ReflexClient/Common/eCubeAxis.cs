/*
 * Three axis values, where NoAxis is zero and so also the enum's default.
 */
namespace ReflexClient.Common
{
	public enum eCubeAxis
	{
		NoAxis,
		Rows,
		Columns,
	}
}
