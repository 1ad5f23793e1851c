/*
 * Sends one copy of trace memory to the base service on its own thread. DumpMemory must be filled
 * before Start. When the send ends, the text is released and the dumper removes itself from the
 * shared list that the listener's finalizer waits on.
 */
using System.Collections;
using System.Threading;


namespace Dortarix.QuareVex.General.Trace
{
	public class TraceDumper
	{
		private string reportID;
		private string module;
		private IBaseService baseService;
		private Thread dumpingThread;
		private ArrayList traceDumperList;

		public string DumpMemory;
		public Thread DumpingThread { get { return dumpingThread; } }

		public TraceDumper(string reportID, string module, IBaseService inBaseService, ArrayList traceDumperList)
		{
			this.reportID    = reportID;
			this.module      = module;
			this.baseService = inBaseService;
			this.traceDumperList = traceDumperList;
		}

		public void Start()
		{
			dumpingThread = new Thread(new ThreadStart(Dumping));

			dumpingThread.Start();
		}

		private void Dumping()
		{
			if (this.baseService != null)
				this.baseService.Dumping(reportID, module, DumpMemory.ToCharArray());

			DumpMemory = null;
			this.traceDumperList.Remove(this);
		}
	}
}
