/*
 * Keeps recent trace text in a ring of 20 StringBuilder segments, each covering a fixed span of
 * milliseconds derived from the trace time. Write maps the elapsed tick count to a segment and
 * clears any segments skipped since the last write. Report and Dump copy the newest segments under
 * the same lock and hand them to a TraceDumper thread.
 */
using System;
using System.Text;
using System.Collections;


namespace Dortarix.QuareVex.General.Trace
{
	public class TraceServiceListener
	{
		public static UInt32 _MemorySegments;

		private readonly StringBuilder[] memory;
		private readonly ArrayList traceDumperList;

		private uint currentSegment;
		private uint segmentAdjustAfterChange;
		private bool adjustForLower;
		private uint cycleSegment;
		private uint segmentsSize;
		private uint initialTick;
		private uint lastTick;

		public string MemoryData
		{
			get{
					int segments = memory.Length;
					string dump = String.Empty;

					for (int i = 0 ; i < segments ; i++)
						dump += memory[i].ToString();

					return dump;
			   }
		}

		public TraceServiceListener(uint traceTime)
		{
			_MemorySegments = 20;
			memory = new StringBuilder[_MemorySegments];

			for (var i = 0; i < _MemorySegments; i++)
				memory[i] = new StringBuilder();

			traceDumperList = new ArrayList();

			initialTick = (uint)Environment.TickCount;
			lastTick = initialTick;
			// Each segment spans (traceTime / 20 + 1) seconds. A trace time of 60 gives 4000 ms,
			// so the ring holds about 80 seconds; a trace time of 0 gives 1000 ms.
			segmentsSize = (((traceTime / _MemorySegments) + 1) * 1000);
		}

		~TraceServiceListener()
		{
			// trying to make sure all threads are done
			// since if not, the dump file won't be full
			// I'm not using timeouts, 
			// if something is wrong the services should be terminated
			try
			{
				// Joins the first dumper's thread repeatedly. Each dumper removes itself when its
				// thread ends, and the loop stops when the empty list throws
				// ArgumentOutOfRangeException.
				while (true)
					((TraceDumper)traceDumperList[0]).DumpingThread.Join();
			}
			catch (ArgumentOutOfRangeException)
			{
			}
		}

		public void WriteLine(string toWrite)
		{
			Write(toWrite + Environment.NewLine);
		}

		public void Write(string toWrite)
		{
			lock(this)
			{
				var now = (uint)Environment.TickCount;

				// The uint tick value has wrapped back toward zero, so indexing restarts from the
				// next ring slot.
				if (now < lastTick)
					AdjustInternalIndexes(now);

				lastTick = now;

				var realSegment = ((now - initialTick) / segmentsSize);
				realSegment += segmentAdjustAfterChange;

				if (this.currentSegment != realSegment)
				{
					// Clears every slot skipped since the last write. Going from segment 3 to 5
					// clears slots 4 and 5, and a jump of 20 or more clears the whole ring.
					for (var newSegment = this.currentSegment + 1; newSegment <= realSegment; newSegment++)
						memory[newSegment % _MemorySegments] = new StringBuilder();

					this.currentSegment = realSegment;
					this.cycleSegment = this.currentSegment % _MemorySegments;
				}

				memory[this.cycleSegment].Append(toWrite);
			}
		}

		public void Report(string reportID, string module, IBaseService inBaseService)
		{
			Dumping(_MemorySegments, reportID, module, inBaseService);
		}

		public void Dump(string reportID, string module, IBaseService inBaseService)
		{
			Dumping(_MemorySegments / 2, reportID, module, inBaseService);
		}

		/// <summary>
		/// Report copies all 20 segments, and Dump copies the newest 10.
		/// </summary>
		private void Dumping(uint segments, string reportID, string module, IBaseService inBaseService)
		{
			if (inBaseService != null)
			{
				var traceDumper = new TraceDumper(reportID, module, inBaseService, traceDumperList);

				traceDumperList.Add(traceDumper);
				lock (this)
					CopyMemory(ref traceDumper.DumpMemory, segments);
				traceDumper.Start();
			}
		}
		
		private void CopyMemory(ref string dumpMemory, UInt32 segments)
		{
            // Copies the window that ends at the current segment. With currentSegment 25 and 10
            // segments it copies 16 through 25, which are slots 16–19 and then 0–5. With
            // currentSegment 3 it starts at 0 and copies 0 through 3. adjustForLower lifts the
            // index by one ring length so the window can reach slots from before a restart.
            var real = this.adjustForLower ? this.currentSegment + _MemorySegments : this.currentSegment;
			uint first = 0;

            if (real >= segments)
				   first = real - segments + 1;

            for (var i = first; i <= real; i++)
				dumpMemory += memory[i % _MemorySegments].ToString();
		}

		private void AdjustInternalIndexes(uint newTick)
		{
			this.cycleSegment = ++this.cycleSegment % _MemorySegments;
			if (this.currentSegment > this.cycleSegment)
				this.adjustForLower = true;

			this.segmentAdjustAfterChange = this.currentSegment = this.cycleSegment;
			this.initialTick = newTick;
			this.memory[this.cycleSegment] = new StringBuilder();			
		}

		public void ChangeTimer(uint traceTime)
		{
			var newSegmentsSize = (((traceTime / _MemorySegments) + 1) * 1000);
			lock (this)
			{
				// Only a changed segment size starts a new slot, so stored text keeps its timing
				// while later writes use the new size.
				if (newSegmentsSize != segmentsSize)
				{
					AdjustInternalIndexes((uint)Environment.TickCount);
					this.segmentsSize = newSegmentsSize;
				}
			}
		}
	}
}
