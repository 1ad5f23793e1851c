using System;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Lifetime;

namespace Dortarix.Tools.Remoting
{	
	[Serializable]
	public class MarshalWithSponsorBase : MarshalByRefObject, ISponsor, IDisposable
	{
		protected bool oneRenewalAfterDispose = false;
		protected bool readyForGC = false;

        protected virtual TimeSpan InitialLifeTime()
        {
            return TimeSpan.FromMinutes(15);
        }

        protected virtual TimeSpan ExtraLifeTime()
        {
            return TimeSpan.FromMinutes(1);
        }

        public override object InitializeLifetimeService()
        {
            ILease lease = (ILease)base.InitializeLifetimeService();

            // Lease settings can only be changed while the lease is still Initial, and changing
            // them later throws, so a lease that is already active is returned unchanged.
            if (lease.CurrentState == LeaseState.Initial)
            {
				lease.InitialLeaseTime = this.InitialLifeTime();
                // sponsorship timeout should be at least this height to take into account
                // serialization/deserialization.  seems like a lot but wanted to reserve it for
                // situations where an object might be very slow to retrieve.  default is 2 minutes;
				lease.SponsorshipTimeout = TimeSpan.FromSeconds(120);
                // don't have access to the CurrentLeaseTime (only sponsors and ILease do).  
                // so extending lifetime by an amount equal to the ExtraLifeTime to give time to renew.
				lease.RenewOnCallTime = this.ExtraLifeTime();

                //  need to implement an ISponsor and register it with the newly created Lease to make Renew requests
                lease.Register(this);
            }

            return lease;
        }

		public virtual void Dispose()
		{
			// remoting disconnect should remove it from the runtime remoting registery and
			// allow it to be recovered if there are no other links
			RemotingServices.Disconnect(this);
			readyForGC = true;
			// this marks the object as being ready for collection
		}

		#region ISponsor Members

		/// <summary>
		/// The lease calls this when it is about to expire. Until Dispose, each call adds
		/// ExtraLifeTime (one minute by default), so the object stays alive as long as this sponsor
		/// answers within SponsorshipTimeout.
		/// </summary>
		public virtual System.TimeSpan Renewal(System.Runtime.Remoting.Lifetime.ILease lease)
		{
			if (readyForGC)
			{
				// After Dispose the sponsor withdraws and returns zero, so the lease lapses
				// instead of being renewed again.
				lease.Unregister(this);
				return TimeSpan.Zero;
			}
			// not disposed yet, keep asking for renewals
			return this.ExtraLifeTime();
		}

		#endregion
	}


	public class MarshalForeverBase : MarshalByRefObject
	{
        public override object InitializeLifetimeService()
        {
            //returning null marks it as non-expiring
            return null;
        }
	}

	public class MarshalSingleCallBase: MarshalByRefObject
	{
        protected virtual TimeSpan InitialLifeTime()
        {
            return TimeSpan.FromSeconds(30);
        }

        public override object InitializeLifetimeService()
        {
            ILease lease = (ILease)base.InitializeLifetimeService();

            if (lease.CurrentState == LeaseState.Initial)
            {
                // With no renewal on call and no sponsor to wait for, the lease never runs past
                // this time (30 seconds by default).
                lease.InitialLeaseTime = this.InitialLifeTime();
                // zero-d out to mark process for immediate GC following call to disconnect
                lease.SponsorshipTimeout = TimeSpan.Zero;
                lease.RenewOnCallTime = TimeSpan.Zero;
            }

            return lease;
        }

	}
}
