/*
 * A predictive parked call-control event type; like the other event values here, it adds nothing
 * beyond its own interface.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class CallControlPredictiveParkedEventValue : CallControlStateChangedEventValue, ICallControlPredictiveParkedEventValue
    {
        /// <summary>
        /// Forwards callState, stateAttribute, callData, canDo, call and externalContext to the
        /// base constructor in that order.
        /// </summary>
        public CallControlPredictiveParkedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
        {
        }
    }
}
