/*
 * Default or customized sorting, as 710 or 711.
 */
namespace Dortarix.QuareVex.General
{
	public enum SortingAlgorithm
	{
		DefaultSortingAlgorithm			= 710,
		CustomizedSortingAlgorithm		= 711
	}
}
