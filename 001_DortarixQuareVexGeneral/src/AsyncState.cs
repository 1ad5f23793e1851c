using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// State handed to a timer or thread-pool callback: it captures the hosting context of the
    /// thread that creates it, and SetInstance restores that context on the thread that runs the
    /// callback.
    /// </summary>
    public class AsyncState
    {
        private readonly string instance;

        public AsyncState()
        {
            instance = HostingHelper.GetInstanceFromContext();
        }

        public void SetInstance()
        {
            HostingHelper.SetInstanceContext(instance);
        }
    }
}
