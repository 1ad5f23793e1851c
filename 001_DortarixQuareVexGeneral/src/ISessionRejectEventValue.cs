/*
 * Reject event with an int reason and the session type.
 */
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionRejectEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    int Reason { get; }

    SessionType Type { get; }

  }

}
