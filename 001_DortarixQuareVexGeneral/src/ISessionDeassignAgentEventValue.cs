/*
 * Event naming the agent removed from a session and the reason.
 */
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionDeassignAgentEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {
    IAgent Agent { get; }

    SessionEventReason Reason { get; }
  }

}
