/*
 * Declares one agent-to-service link: sign-in and ready flags, the not-ready reason, the service
 * name, a home tab marker and the script validation setting.
 */
namespace Dortarix.QuareVex.General
{
	public interface IAgentService
	{
		IService Service { get; }

		bool SignedIn { get; }

		bool Ready { get; }

		IServiceNotReadyReason ServiceNotReadyReason { get; }

		string ServiceName { get; }

		bool HomeTabService { get; }

		ValidateAgentScript ValidateAgentScript { get; }
	}
}
