/*
 * Predictive session start event with its interaction ID and UTC operation date.
 */
using System;
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionPredictiveStartEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    int  InteractionID { get; }
    DateTime UTCCallOperationDate { get; }

  }
}
