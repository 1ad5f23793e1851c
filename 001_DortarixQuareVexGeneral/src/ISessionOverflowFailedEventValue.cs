/*
 * Overflow event that also reports the reason the overflow failed.
 */
using System.ServiceModel;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionOverflowFailedEventValue : ISessionOverflowEventValue, ISessionStateChangedEventValue, ICommonEventValue
  {
    SessionEventReason OverflowFailedReason { get; }
  }

}
