/*
 * Delegate that takes notifier event arguments and returns nothing.
 */
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.OneSocket;

namespace Dortarix.QuareVex.General
{
    public delegate void SendNotificationDelegate(NotifierServiceEventArgs eventArgs);
}
