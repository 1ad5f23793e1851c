/*
 * Registration delegate matching AsyncRegister, with an extra Sequencer argument passed between
 * the timeout and the subscriptions.
 */
using System;
using System.Collections.Generic;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    public delegate EntityID AsyncRegisterWithSeq(
        EntityID subscriber,
        TimeSpan timeout,
        Sequencer sequencer,
        List<NotifierServiceEventHandlerContext> subscriptions);

}
