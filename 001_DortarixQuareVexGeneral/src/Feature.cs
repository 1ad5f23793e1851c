/*
 * Countable features, such as logged-in agents and calls in IVR, numbered from GeneralEvent.
 */
namespace Dortarix.QuareVex.General
{

    public enum Feature
    {
        LoggedInAgents          = (int)GeneralEvent.FeatureLoggedInAgents,
        LoggedInSupervisors     = (int)GeneralEvent.FeatureLoggedInSupervisors,
        CallsInIVR              = (int)GeneralEvent.FeatureCallsInIVR
    }

}
