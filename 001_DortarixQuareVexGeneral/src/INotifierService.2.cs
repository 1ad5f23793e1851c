using System.Net.Sockets;
using System.Timers;
using Dortarix.Tools;
using Dortarix.QuareVex.General.Shared;
using Dortarix.Tools.Logger;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.OneSocket;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Kind of change made to a node: added, removed or updated.
    /// </summary>
    public enum NodeOperationType
    {
        Added,
        Removed,
        Updated
    }

    public delegate void NotifierServiceEventHandler(object sender, NotifierServiceEventArgs e);
    /// <summary>
    /// The extra stack callback is passed along so the handler can continue a chain of callbacks.
    /// </summary>
    public delegate void NotifierServiceEventStackedHandler(object sender, object state, NotifierServiceEventArgs e, RemoteCallBackHandler stack);
    public delegate void OnAnyNotificationDelegate(object sender, NotifierServiceEventArgs e);
}
