/*
 * Delegate that extends a subscriber's registration by a further TimeSpan.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public delegate void AsyncRegisterKeepAlive(EntityID subscriber, TimeSpan moreTime);
}
