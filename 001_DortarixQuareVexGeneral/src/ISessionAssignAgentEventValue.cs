/*
 * Session event naming the agent assigned and the interaction leg involved.
 */
using System.ServiceModel;
using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionAssignAgentEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    IAgent Agent { get; }
    IInteractionLeg InteractionLeg { get; }

  }
}
