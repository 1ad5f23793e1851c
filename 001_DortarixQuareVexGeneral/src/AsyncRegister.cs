/*
 * Delegate that registers a subscriber with a timeout and event subscriptions, returning an
 * EntityID.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
    public delegate EntityID AsyncRegister(
        EntityID subscriber,
        TimeSpan timeout,
        List<NotifierServiceEventHandlerContext> subscriptions);
}
