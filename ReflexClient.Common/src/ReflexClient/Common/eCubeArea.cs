/*
 * Four areas numbered zero to three; the uppercase aliases reuse those same values.
 */
namespace ReflexClient.Common
{
	public enum eCubeArea
	{
		None,
		RowHeader,
		ColumnHeader,
		Datacell,
		ROW_HEADER = RowHeader,
		COLUMN_HEADER = ColumnHeader,
		CELL = Datacell,
	}
}
