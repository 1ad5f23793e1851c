/*
 * Supervisor readiness for help: 1500 means not ready and 1501 means ready.
 */
namespace Dortarix.QuareVex.General
{
    public enum SupervisorReadiness
    {
        NotReadyForHelp = 1500,
        ReadyForHelp = 1501
    }
}
