/*
 * Contract for sending one message to a list of destination entities of a given type, and for
 * reading messages back page by page for a supervisor or an agent through a filter.
 */
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.BroadcastMessage;

namespace Dortarix.QuareVex.General.BroadcastMessagesWeb
{
    public interface IBroadcastMessagesWebService
    {
        int BroadcastMessage(string username, string password, DestinationEntityType destinationEntityType, int[] destinationEntityList, Message message);

        MessageList GetMessagesBySupervisor(int supervisorID, MessageFilter filter, int pageIndex, int pageSize);

        MessageList GetMessagesByAgent(int agentID, MessageFilter filter, int pageIndex, int pageSize);
    }
}
