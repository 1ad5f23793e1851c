/*
 * Chains two throttling gates from GateFactory. Requests enter a concurrent-request gate, which
 * forwards to a time-window gate, which forwards to the supplied next gate. Both gates are
 * disposed together.
 */
using System;


namespace Dortarix.QuareVex.General.Throttling
{
    public class DoubleGate : IDoubleGate, IDisposable
    {
        

        public IThrottlingGate FrontGate { get; private set; }
        public IThrottlingGate BackGate { get; private set; }

        public DoubleGate(IThrottlingConfiguration configuration, IThrottlingGate nextGate,
                          string name, IDoubleGate oldGate,
                          Dortarix.Tools.Trace.TraceClientBase.WriteAllDelegate writeAllDelegate,
                          ThreadPool.IWorkDispatcher workDispatcher)
        {
            // This gate is built first because the front gate takes it as its next gate. When an
            // old double gate is given, its matching back gate is passed on.
            BackGate = GateFactory.CreateTimeWindowGate(configuration, nextGate, name + @"\TIMEWINDOW", oldGate != null ? oldGate.BackGate : null, writeAllDelegate, workDispatcher);
            FrontGate = GateFactory.CreateConcurrentRequestGate(configuration, BackGate, name + @"\CONCURRENT", oldGate != null ? oldGate.FrontGate : null, writeAllDelegate, workDispatcher);

        }

        ~DoubleGate()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                BackGate.Dispose();
                FrontGate.Dispose();
            }
        }
    }
}
