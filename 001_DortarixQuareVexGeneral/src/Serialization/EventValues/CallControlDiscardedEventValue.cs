/*
 * A discarded call-control event type that adds no fields or behaviour to its state-changed base
 * class.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class CallControlDiscardedEventValue : CallControlStateChangedEventValue, ICallControlDiscardedEventValue
    {
        /// <summary>
        /// Hands all six arguments to the base constructor unchanged and in the same order.
        /// </summary>
        public CallControlDiscardedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
        {
        }
    }
}
