/*
 * Session abandon event: the session type, the UTC operation date and the outcome reason.
 */
using System;
using System.ServiceModel;
using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionAbandonEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    SessionType Type { get; }
    DateTime UTCCallOperationDate { get; }
    OutcomeReasons OutcomeReasonID { get; }

  }
}
