/*
 * Overflow event: the contact as a plain string, an int reason, the session type and the
 * interaction ID.
 */
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionOverflowEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    string Contact { get; }

    int Reason { get; }

    SessionType Type { get; }

    int InteractionID { get; }

  }

}
