/*
 * Names the product's component ids; the numbers have gaps, so casting an arbitrary int to this
 * enum can give a value with no named member.
 */
namespace Dortarix.Tools
{
    /// <summary>
    /// The product's components, by component id.
    /// </summary>
    public enum EntityType
    {
        QUAREVEX_SERVER = 0,
        BaseService = 1001,
        NotifierProcess = 1005,
        TimerProcess = 1006,
        NotifierProcessInternal = 1007,
        QuareVexRouter = 2003,
        QuareVexScriptEngine = 2005,
        QuareVexSM = 2006,
        QuareVexStatistics = 2009,
        QuareVexListManagement = 2020,
        QuareVexMail = 2037
    }
}
