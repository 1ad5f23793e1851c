using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.QuareVex.General.ThreadPool;

namespace Dortarix.QuareVex.General.Throttling
{
    /// <summary>
    /// Class used to create Manager.
    /// </summary>
    public static class ThrottlingFactory
    {

        /// <summary>
        /// Creates new Manager.
        /// </summary>
        /// <param name="locationStorage">The shared location storage.</param>
        /// <param name="workDispatcher">The threadpool for invoking the requests.</param>
        /// <returns>Manager instance.</returns>
        public static IThrottlingManager Create(ILocationStorage locationStorage, IWorkDispatcher workDispatcher)
        {
            return new ThrottlingManager(locationStorage, workDispatcher);
        }
    }
}
