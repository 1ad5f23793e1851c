using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// An agent's break as the server manager schedules it, handed on as given.
    /// </summary>
    [Serializable]
    public class AgentScheduledBreak
    {
    }
}
