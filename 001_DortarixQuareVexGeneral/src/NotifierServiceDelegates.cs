using System.Net.Sockets;
using System.Timers;
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.OneSocket;

namespace Dortarix.QuareVex.General
{
    // A second NodeOperationType; the one in INodeInfo.cs is built (README).
#if false
    /// <summary>
    /// Kind of change made to a node: added, removed or updated.
    /// </summary>
    public enum NodeOperationType
    {
        Added,
        Removed,
        Updated
    }
#endif

    public delegate void NotifierServiceEventHandler(object sender, NotifierServiceEventArgs e);
    /// <summary>
    /// The extra stack callback is passed along so the handler can continue a chain of callbacks.
    /// </summary>
    public delegate void NotifierServiceEventStackedHandler(object sender, object state, NotifierServiceEventArgs e, RemoteCallBackHandler stack);
    public delegate void OnAnyNotificationDelegate(object sender, NotifierServiceEventArgs e);
}
