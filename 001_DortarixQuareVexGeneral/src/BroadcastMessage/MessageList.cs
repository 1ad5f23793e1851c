/*
 * A message page typed to plain Message elements.
 */
using System;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    [Serializable]

    public class MessageList : GenericMessageList<Message>
    {
    }
}
