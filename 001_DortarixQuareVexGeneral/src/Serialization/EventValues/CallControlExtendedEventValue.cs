/*
 * A call-control event type for an extended call, differing from its base class only by the
 * interface it implements.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class CallControlExtendedEventValue : CallControlStateChangedEventValue, ICallControlExtendedEventValue
    {
        /// <summary>
        /// Nothing is checked here; every argument goes straight to the base constructor.
        /// </summary>
        public CallControlExtendedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
        {
        }
    }
}
