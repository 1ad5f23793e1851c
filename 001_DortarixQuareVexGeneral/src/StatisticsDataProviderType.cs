/*
 * Which entity statistics come from, numbered 7600 to 7603.
 */
namespace Dortarix.QuareVex.General
{
    public enum StatisticsDataProviderType
    {
        Agent = 7600,
        Team = 7601,
        Service = 7602,
        ServiceAgent = 7603
    }
}
