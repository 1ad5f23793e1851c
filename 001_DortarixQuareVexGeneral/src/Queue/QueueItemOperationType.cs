using Dortarix.Tools;
using Dortarix.Tools.Logger;

namespace Dortarix.QuareVex.General.Queue
{
    public enum QueueItemOperationType
    {
        None = 0,
        Pickup = 1
    }
}
