/*
 * Service lookups by integer ID: the current state and the service data object.
 */
namespace Dortarix.QuareVex.General.Stateless
{
	public interface IServiceStateless
	{
		ServiceState GetState(int serviceID);
		IServiceData GetServiceData(int serviceID);
	}
}
