/*
 * How a service picks an agent: most idle or most available.
 */
namespace Dortarix.QuareVex.General
{
    public enum ServiceRoutingAlgorithm
    {
        MostIdleAgent = 700,
        MostAvailableAgent = 701
    }
}
