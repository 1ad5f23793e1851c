/*
 * Statistics source constants: CurrentService is 0 and AllPredictiveServices is -1.
 */
namespace Dortarix.QuareVex.General
{
	public static class StatisticsSource
	{
		public const int CurrentService = 0;
		public const int AllPredictiveServices = -1;
	}
}
