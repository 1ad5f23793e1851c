using System.Collections;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.Tools.Remoting;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// State that a script sees while it handles one session.
    /// </summary>
    public interface IScriptContext
    {

        ISession Session { get; }

        IAgent PreferedAgent { get; set; }

        /// <summary>
        /// Local view of the session.
        /// </summary>
        SessionInfo _LocalSession { get; }
        
        IService AssignedService { get; set; }

        /// <summary>
        /// Data cache that CleanCache clears.
        /// </summary>
        Hashtable CacheDatabag { get; }

        /// <summary>
        /// True when the script is running for a session taken from a shelf.
        /// </summary>
        bool RunningFromShelf { get; }

        // settable outcome
        ScriptSessionOutcome SessionOutcome { get; set; }

        // for proper routing after session transfers (ex: session.transfer, session.conference, session.punchInForHelp)
        int SessionHandledAgentId { get; set; }

        // settable outcome reason id
        int OutcomeReasonID { get; set; }

        /// <summary>
        /// Empties CacheDatabag.
        /// </summary>
        void CleanCache();
    }

}
