/*
 * Event value that carries a message and the message event type it reports.
 */
using Dortarix.QuareVex.General;
using static Dortarix.QuareVex.General.Event;

namespace Dortarix.QuareVex.General
{
	public interface IMessageEventValue : ICommonEventValue
	{

		IMessage Message { get; }

		Event.Message EventType { get; }

    }

}
