/*
 * A service exposes its ID, current state and configuration data.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    public interface IService
    {
        int ServiceID { get; }

        ServiceState State { get; }

        IServiceData ServiceData { get; }
    }

}
