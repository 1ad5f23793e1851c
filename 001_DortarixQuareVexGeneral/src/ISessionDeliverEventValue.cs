/*
 * Delivery event for a session: the target agent and the session type.
 */
using System;
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
  public interface ISessionDeliverEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {
    IAgent Agent { get; }

    SessionType Type { get; }
  }
      
}
