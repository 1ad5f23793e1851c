/*
 * Business outcome change on a session: the agent, the new outcome and the previous outcome.
 */
using System.ServiceModel;
using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface ISessionBusinessOutcomeEventValue : ISessionStateChangedEventValue, ICommonEventValue
    {

        IAgent Agent { get; }

        int BusinessOutcome { get; }

        int PreviousBusinessOutcome { get; }

    }
}
