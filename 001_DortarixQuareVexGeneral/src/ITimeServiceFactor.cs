/*
 * Pairs an integer level with an integer percentage, both read-only.
 */
namespace Dortarix.QuareVex.General
{
    public interface ITimeServiceFactor
    {
        int Level { get; }
        int Percentage { get; }
    }
}
