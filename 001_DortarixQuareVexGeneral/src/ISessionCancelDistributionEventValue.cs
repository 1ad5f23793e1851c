/*
 * Cancelled distribution event: the session type and whether the contact is rolled back.
 */
using System;
using System.ServiceModel;

namespace Dortarix.QuareVex.General
{
    public interface ISessionCancelDistributionEventValue : ISessionStateChangedEventValue, ICommonEventValue
    {
        
        SessionType Type { get; }
        bool RollbackContact { get; }
        
    }
}
