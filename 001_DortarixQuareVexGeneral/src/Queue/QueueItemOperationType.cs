/*
 * Operation on a queue item: None, which is zero and the default, or Pickup.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Queue
{
    public enum QueueItemOperationType
    {
        None = 0,
        Pickup = 1
    }
}
