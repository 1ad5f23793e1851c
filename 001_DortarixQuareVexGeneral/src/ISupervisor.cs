using System.Runtime.Remoting;
using System.Runtime.Remoting.Lifetime;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// A supervisor whose readiness changes are asynchronous and reported through the callback and
    /// state passed in.
    /// </summary>
    public interface ISupervisor
    {
        int SupervisorID { get; }

        /// <summary>Signals ready for help.</summary>
        void SetReadyForHelp(RemoteCallBackHandler cb, object state);

        /// <summary>Signals not ready for help.</summary>
        void SetNotReadyForHelp(RemoteCallBackHandler cb, object state);

        /// <summary>Returns the event context for supervisor events.</summary>
        string SupervisorEventContext { get; }

        /// <summary>Supervisor readiness for help.</summary>
		SupervisorReadiness ReadinessState { get; }
    }
}
