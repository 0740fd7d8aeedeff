/*
 * Eight score types take values zero to seven; the later names are aliases, for example VUMeter
 * equals SCORECARD, five.
 */
namespace ReflexClient.Common
{
	public enum eCubeScoreType
	{
		None,
		Value,
		Progression,
		ByCode,
		ImageRangeValue,
		SCORECARD,
		PTM,
		Colors,
		NoScore = None,
		eCubeScoreType_value = Value,
		Base = Value,
		eCubeScoreType_progression = Progression,
		Tendancy = Progression,
		VUMeter = SCORECARD,
	}
}
