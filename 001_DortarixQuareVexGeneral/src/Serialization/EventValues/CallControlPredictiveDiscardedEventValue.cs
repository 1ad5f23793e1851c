/*
 * Marks a predictive discarded call-control event by its type alone, keeping the data and
 * behaviour of the state-changed base class unchanged.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class CallControlPredictiveDiscardedEventValue : CallControlStateChangedEventValue, ICallControlPredictiveDiscardedEventValue
    {
        /// <summary>
        /// The body is empty, so construction does only what the base constructor does with these
        /// six arguments.
        /// </summary>
        public CallControlPredictiveDiscardedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
        {
        }

    }
}
