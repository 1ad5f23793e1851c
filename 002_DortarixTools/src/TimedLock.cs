/*
 * Lets callers take a lock with a time limit inside a using block: Lock enters the object's
 * monitor or throws LockTimeoutException once the timeout passes, and Dispose releases it.
 * Equality compares the locked objects rather than wrapper instances.
 */
using System;
using System.Threading;

namespace Dortarix.Tools
{
    public class TimedLock : IDisposable
    {
        public static Action<string> WriteHandle = null;

        private static void WriteDebug(string info)
        {
            if (WriteHandle == null) return;
            WriteHandle(info);
        }

        private readonly object target;

        public static TimedLock Lock(object o)
        {
            // Applies the default ten-second timeout.
            return Lock(o, TimeSpan.FromSeconds(10));
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            try
            {
                // A non-TimedLock argument makes this cast throw, which the catch turns into
                // false.
                TimedLock tl = (TimedLock)obj;

                if (target == null && tl.target == null) return true;
                if (target == null || tl.target == null) return false;

                return target.Equals(tl.target);
            }
            catch
            {
                return false;
            }
        }

        public static bool operator == (TimedLock x, TimedLock y)
        {
            // Two nulls compare equal, and a null left with a non-null right compares unequal.
            if (ReferenceEquals(x, null)) return ReferenceEquals(y, null);
            return x.Equals(y);
        }

        public static bool operator !=(TimedLock x, TimedLock y)
        {
            return !(x == y);
        }

        public static TimedLock Lock(object o, TimeSpan timeout)
        {
            TimedLock tl = new TimedLock(o);
            if (!Monitor.TryEnter(o, timeout))
            {
                // On timeout nothing is held, so the new wrapper is simply dropped.
                throw new LockTimeoutException();
            }
            return tl;
        }

        private TimedLock(object o)
        {
            target = o;
        }

        public void Dispose()
        {
            // Monitor.Exit throws if the calling thread does not hold this lock.
            Monitor.Exit(target);
        }
    }
}
