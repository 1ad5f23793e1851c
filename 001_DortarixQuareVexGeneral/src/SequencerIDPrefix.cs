/*
 * Each value is a distinct multiple of 100,000,000, so the leading digit alone tells them apart,
 * and all of them fit within int range.
 */
namespace Dortarix.QuareVex.General
{
    public enum SequencerIDPrefix
    {
        AgentSession = 500000000,
        Session = 300000000,
        Agent = 100000000,
        Call = 400000000,
        CallIM = 800000000,
        CallPark = 700000000,
        Service = 600000000
    }
}
