/*
 * Extends the shared trace client with three additions: settings read from a base service, live
 * reconfiguration through notifier events, and an optional in-memory copy of recent lines kept by
 * a TraceServiceListener. The full constructor loads parameters, builds the error writer, zips old
 * files and then starts notifier registration, which wires notifier operations back to
 * OnDBTraceParameterChanged and OnTraceDumper. UpdateParameters decides whether the memory
 * listener exists, and WriteLine feeds that listener the lines that pass the configured level.
 * Report and OnTraceDumper hand the memory to the base service, and reportIDs lets the client skip
 * dump notifications for reports it started itself.
 */
using System;
using System.Text;
using System.Threading;
using System.Diagnostics;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.Tools;
using Dortarix.Tools.Trace;
using Dortarix.Tools.Remoting;
using Dortarix.QuareVex.General.DBChange;


namespace Dortarix.QuareVex.General.Trace
{
	public class TraceClient : TraceClientBase
	{
		public delegate void AsyncNotifierRegistration();

		private readonly IBaseService baseService;
		private readonly int componentID;
		private readonly FileHeaderDelegate myCaller;
		/// <summary>
		/// IDs of reports started by this client through Report. OnTraceDumper consumes each one
		/// once. The list is guarded by locking the list itself.
		/// </summary>
		private readonly List<string> reportIDs;
		private INotifierService notifierService;
		/// <summary>
		/// Set once registration with the current notifier service has started. It is read and
		/// written only under lock(this).
		/// </summary>
		private bool registerRequested;
		private readonly object traceMutex = new object();
		private TraceClientEntity traceClientEntity;
		private TraceServiceListener traceServiceListener;

		public class Acronym
		{
			public const string Sequencer		    = "SEQ:";
			public const string SequenceNumber	    = "SN:";
			public const string SessionID		    = "S:";
			public const string LicenseID			= "LC:";
			public const string ServiceID		    = "SR:";
			public const string FeatureID			= "FT:";
			public const string InteractionID	    = "I:";
			public const string InteractionLegID   	= "IL:";
			public const string ContactID		    = "C:";
			public const string ListID			    = "L:";
			public const string SupervisorID	    = "SUP:";
			public const string SessionState	    = "SST:";
			public const string SessionStateDate   	= "SSTDT:";
			public const string AgentSessionState   = "ASST:";
			public const string AgentSessionStateDate   = "ASSTDT:";
			public const string AgentState		    = "AST:";
			public const string AgentStateDate		= "ASTDT:";
			public const string ServiceState	    = "SRST:";
			public const string AgentID			    = "A:";
			public const string AgentSessionID	    = "AS:";
			public const string CallSite		    = "CSITE:";
			public const string AgentSite		    = "ASITE:";
			public const string EventType		    = "EVT:";
			public const string EventContext	    = "EVTC:";
			public const string NotReadyReason	    = "NRR:";
			public const string ChangeNotReadyReason = "CHNRR:";
			public const string NotReadyReasonDate  = "NRRDT:";
			public const string SkillID			    = "SK:";
			public const string Team				= "T:";

			public const string AvailableTime	    = "AvT:";
			public const string AvailableTimeByService = "AvTSR:";
			public const string PreviewTime		    = "PT:";
			public const string AlertingTime	    = "AT:";
			public const string TalkTime		    = "TT:";
			public const string HoldTime		    = "HT:";
			public const string WrapupTime		    = "WT:";
			public const string HelpTime		    = "HpT:";
			public const string ParkTime		    = "PkT:";
			public const string WaitingTime		    = "WaT:";
			public const string WaitingTimeByService = "WaTSR:";
			public const string BusinessOutcome     = "BO:";
			public const string PreviousBusinessOutcome = "P.BO:";

			public const string UTCStart		    = "UTCStart:";
			public const string UTCEnd			    = "UTCEnd:";
			public const string UTCDequeue         = "UTCDeq:";
			public const string UTCEnqueue         = "UTCEnq:";

			public const string FinalSegment	    = "FS:";
			public const string QueuePriority	    = "QP:";
			public const string UserID			    = "U:";

			public const string MediaType		    = "MT:";
			public const string SessionType	        = "ST:";
			public const string Operation		    = "O:";
			public const string ServiceType	        = "SRT:";
			public const string TimerID		        = "TM:";

			public const string ANI                = "ANI:";
			public const string DNIS               = "DNIS:";
			public const string Extension			= "EXT:";

			public const string IN					= ">>";
			public const string OUT				= "<<";
			
			private static string legend;

			/// <summary>
			/// The legend is built on the first call and cached in a static field. There is no
			/// lock, so simultaneous first calls may each build it, but they produce the same text.
			/// Each prefix is padded to 7 characters, so "A:" gets five spaces before "Agent ID",
			/// while longer prefixes such as "UTCStart:" get no padding. ParkTime, UserID and
			/// BusinessOutcome are not listed, so a new prefix appears here only if it is added
			/// explicitly.
			/// </summary>
			public static string Legend()
			{
				if (legend == null)
				{
					legend = "..........QuareVex Legend.........." + Environment.NewLine
						+ AgentID.PadRight(7)					+ "Agent ID" + Environment.NewLine
						+ AgentSessionID.PadRight(7)			+ "AgentSession ID" + Environment.NewLine
						+ SessionID.PadRight(7)				+ "Session ID" + Environment.NewLine
						+ ServiceID.PadRight(7)				+ "Service ID" + Environment.NewLine
						+ InteractionID.PadRight(7)			+ "Interaction ID" + Environment.NewLine
						+ InteractionLegID.PadRight(7)			+ "InteractionLeg ID (Call, Email)" + Environment.NewLine
						+ Team.PadRight(7)					+ "Team" + Environment.NewLine
						+ TimerID.PadRight(7)					+ "Timer ID" + Environment.NewLine
						+ Sequencer.PadRight(7)				+ "Sequencer" + Environment.NewLine
						+ SequenceNumber.PadRight(7)			+ "SequenceNumber" + Environment.NewLine
						+ AgentSite.PadRight(7)				+ "Agent Site" + Environment.NewLine
						+ CallSite.PadRight(7)					+ "Call Site" + Environment.NewLine
						+ SupervisorID.PadRight(7)			+ "Supervisor ID" + Environment.NewLine
						+ ContactID.PadRight(7)				+ "Contact ID" + Environment.NewLine
						+ SessionState.PadRight(7)				+ "Session State" + Environment.NewLine
						+ SessionStateDate.PadRight(7)			+ "Session State DateTime" + Environment.NewLine
						+ AgentSessionState.PadRight(7)			+ "AgentSession State" + Environment.NewLine
						+ AgentSessionStateDate.PadRight(7)			+ "AgentSession State DateTime" + Environment.NewLine
						+ AgentState.PadRight(7)				+ "Agent State" + Environment.NewLine
						+ ServiceState.PadRight(7)			+ "Service State" + Environment.NewLine
						+ EventType.PadRight(7)				+ "Event Type" + Environment.NewLine
						+ EventContext.PadRight(7)			+ "Event Context" + Environment.NewLine
						+ NotReadyReason.PadRight(7)			+ "NotReady Reason" + Environment.NewLine
						+ ChangeNotReadyReason.PadRight(7)		+ "Changed NotReady Reason" + Environment.NewLine
						+ PreviewTime.PadRight(7)				+ "Preview Time" + Environment.NewLine
						+ AlertingTime.PadRight(7)				+ "Alerting Time" + Environment.NewLine
						+ TalkTime.PadRight(7)					+ "Talk Time" + Environment.NewLine
						+ WrapupTime.PadRight(7)				+ "Wrapup Time" + Environment.NewLine
						+ HelpTime.PadRight(7)					+ "Help Time" + Environment.NewLine
						+ HoldTime.PadRight(7)					+ "Hold Time " + Environment.NewLine
						+ WaitingTime.PadRight(7)				+ "Waiting Time" + Environment.NewLine
						+ WaitingTimeByService.PadRight(7)		+ "Waiting Time by Service" + Environment.NewLine
						+ MediaType.PadRight(7)				+ "Media Type" + Environment.NewLine
						+ SessionType.PadRight(7)				+ "Session Type" + Environment.NewLine
						+ Operation.PadRight(7)				+ "DBChange Operation" + Environment.NewLine
						+ ServiceType.PadRight(7)				+ "Service Type" + Environment.NewLine
						+ SkillID.PadRight(7)					+ "Skill ID" + Environment.NewLine
						+ AvailableTime.PadRight(7)			+ "Available Time" + Environment.NewLine
						+ AvailableTimeByService.PadRight(7)	+ "Available Time By ServiceID" + Environment.NewLine
						+ UTCStart.PadRight(7)					+ "UTC Start" + Environment.NewLine
						+ UTCEnd.PadRight(7)					+ "UTC End" + Environment.NewLine
						+ FinalSegment.PadRight(7)				+ "Interaction Final Segment" + Environment.NewLine
						+ QueuePriority.PadRight(7)			+ "Enqueue priority" + Environment.NewLine
						+ ANI.PadRight(7)						+ "Automatic Number Identification (From)" + Environment.NewLine
						+ DNIS.PadRight(7)						+ "Dialed Number Identification Service (To)" + Environment.NewLine
						+ Extension.PadRight(7)				+ "Extension" + Environment.NewLine
						+ UTCEnqueue.PadRight(7)				+ "DateTime of Enqueue event" + Environment.NewLine
						+ UTCDequeue.PadRight(7)				+ "DateTime of Dequeue event" + Environment.NewLine
						+ FeatureID.PadRight(7)				+ "Feature ID" + Environment.NewLine
						+ LicenseID.PadRight(7)				+ "License ID" + Environment.NewLine
						+ "........................................";
				}

				return legend;
			}
		}

		/// <summary>
		/// Writes a warning to the Windows event log under Define.EventSource and swallows any
		/// failure, so the catch blocks that call it never raise a second exception.
		/// </summary>
		private static void EventLogWrite(string message)
		{
			var eventLog = new EventLog();
			eventLog.Source = Define.EventSource;
			try
			{
				eventLog.WriteEntry(message, EventLogEntryType.Warning);
			}
			catch
			{
			}
		}

		public TraceClient()
		{
		}
		
		public TraceClient(string componentName, int componentID,
			IBaseService inBaseService, INotifierService inNotifierService, FileHeaderDelegate myCaller)
		{
			baseService = inBaseService;
			notifierService = inNotifierService;
			this.componentID = componentID;
			this.componentName = componentName;
			this.myCaller = myCaller;

			// A default must exist before any UpdateParameters call, because UpdateParameters
			// reads the current UseTraceService flag. These defaults also stay in effect when
			// baseService is null, since GetTraceParameters then applies nothing.
			traceParameters = new TraceParameters();

			reportIDs = new List<string>();

			// Clears every System.Diagnostics.Trace listener for the whole process, not only those
			// added by this client.
			System.Diagnostics.Trace.Listeners.Clear();

			try
			{
				// GetTraceParameters handles service failures itself, so this catch is reached
				// only when applying the parameters throws. It then logs to the event log and
				// applies hard-coded debug-level settings.
				GetTraceParameters();
			}
			catch(Exception e)
			{
				EventLogWrite(componentName + "@" + HostingHelper.GetInstanceFromContext()
					+ Environment.NewLine + "Failed to get trace parameters!"
					+ Environment.NewLine + e.Message);

				UpdateParameters(new TraceParameters(Level.debug, false,
					0, true, @"C:\Dortarix\Logs", null, componentID, 30, 30, 10, null, true, false));
			}

			try
			{
                // Uses the file path, size limit and zip password of the parameters applied above,
                // so it must run after them. A failure here also skips ZipOldFiles and notifier
                // registration.
                traceError = new TraceError(traceParameters.FilePath, this.componentName,
					traceParameters.MaxFilesSizeMBytes,
					traceParameters.ZipPassword);
				ZipOldFiles();

                // Registration goes through AsyncHelper.FireAndForget instead of a direct call, so
                // the constructor does not wait on the remote calls. NotifierRegistration reports
                // its own failures to the event log.
                AsyncHelper.FireAndForget(new TraceClient.AsyncNotifierRegistration(NotifierRegistration), null);
            }
			catch(Exception e)
			{
				EventLogWrite(componentName + "@" + HostingHelper.GetInstanceFromContext()
					+ Environment.NewLine + "Failed to create trace error"
					+ Environment.NewLine + e.Message);
			}

			System.Diagnostics.Trace.AutoFlush = true;
		}

		/// <summary>
		/// Takes parameters directly. Because baseService stays null, parameter reloads and Report
		/// do nothing on this instance.
		/// </summary>
		public TraceClient(string componentName, TraceParameters parameters)
			: base(componentName, parameters)
		{
		}

		public void OnDBTraceParameterChanged(object sender, NotifierServiceEventArgs e)
		{
			if (baseService != null)
				this.UpdateParameters(baseService.GetProfileTraceParameters(this.componentID));
		}

		public void OnTraceDumper(object sender, NotifierServiceEventArgs e)
		{
			var reportID = (string)e.EventValue;

			// An ID started by Report on this client is removed and skipped once, since Report
			// already dumped memory for it. Any other ID dumps the newest half of the memory ring.
			lock (reportIDs)
			{
				if (reportIDs.Contains(reportID))
				{
					reportIDs.Remove(reportID);
					return;
				}
			}

			if (traceServiceListener != null && baseService != null)
				traceServiceListener.Dump(reportID, componentName, baseService);
		}

		/// <summary>
		/// There are four cases on the old and new UseTraceService flags. On to on keeps the stored
		/// text and only resizes the segments; on to off drops the listener and its text; off to on
		/// creates an empty listener; off to off keeps none. The base call stores the new
		/// parameters last, so the checks above still see the old ones.
		/// </summary>
		protected override void UpdateParameters(TraceParameters inTraceParameters)
		{
			if (this.traceParameters.UseTraceService)
			{
				if (inTraceParameters.UseTraceService)
					this.traceServiceListener.ChangeTimer((uint)inTraceParameters.TraceTime);
				else
					this.traceServiceListener = null;
			}
			else
			{
				if (inTraceParameters.UseTraceService)
					this.traceServiceListener = new TraceServiceListener((uint)inTraceParameters.TraceTime);
				else
					this.traceServiceListener = null;
			}

			base.UpdateParameters(inTraceParameters);
		}

		/// <summary>
		/// Runs at most once per notifier service: registerRequested is set under the lock before
		/// any remote work, so concurrent or repeated calls return early. A failed attempt, or a
		/// new service handed to the public overload, clears it.
		/// </summary>
		private void NotifierRegistration()
		{
			if (this.notifierService == null)
				return;

			// Captures the caller's instance context so the finally block can restore it after
			// registration runs under the system context.
			var savedInstance = HostingHelper.GetInstanceFromContext();

			try
			{
				// The check and the set happen together under the lock, so only one caller
				// proceeds. Setting the flag before the remote work also makes a second call
				// during registration return early.
				lock (this)
				{
					if (this.registerRequested)
						return;

					this.registerRequested = true;
				}

				HostingHelper.SetSystemContext();

				this.traceClientEntity = new TraceClientEntity(this.componentName, this);
				// Profile updates are filtered to this componentID. Preferences and dump requests
				// are not filtered. Trace-machine updates are filtered to the all-machines
				// subcomponent.
				this.traceClientEntity.AddNotifierServiceEventHandler(
					new RemoteCallBackHandler(new NotifierServiceEventHandler(OnDBTraceParameterChanged)),
					(int)DBChangeOperation.UpdateProfile, componentID.ToString());
				this.traceClientEntity.AddNotifierServiceEventHandler(
					new RemoteCallBackHandler(new NotifierServiceEventHandler(OnDBTraceParameterChanged)),
					(int)DBChangeOperation.UpdatePreferences);
				this.traceClientEntity.AddNotifierServiceEventHandler(
					new RemoteCallBackHandler(new NotifierServiceEventHandler(OnTraceDumper)),
					(int)DBChangeOperation.Dumpering);
				this.traceClientEntity.AddNotifierServiceEventHandler(
					new RemoteCallBackHandler(new NotifierServiceEventHandler(OnDBTraceParameterChanged)),
					(int)DBChangeOperation.UpdateTraceMachine, ((int)Dortarix.DB.SubComponentID.AllMachines).ToString());
				this.traceClientEntity.RegisterEntity(this.notifierService, Entity.DefaultTimeout);

				// Each time the entity reports itself registered, the parameters are read again
				// from the base service.
				this.traceClientEntity.OnEntityRegistered += traceClientEntity_OnEntityRegistered;
			}
			catch (Exception e)
			{
				// Clears the flag so a later call can retry. The entity built above remains in
				// traceClientEntity.
				lock (this)
					this.registerRequested = false;

				EventLogWrite(this.componentName + Environment.NewLine + "TraceClient failed to register notifications!"
					+ Environment.NewLine + e.ToString());
			}
			finally
			{
				HostingHelper.SetInstanceContext(savedInstance);
			}
		}

		/// <summary>
		/// A null baseService yields null parameters, and nothing is applied. A service failure is
		/// logged and replaced with debug-level file tracing into the directory named by the TEMP
		/// environment variable. Exceptions from UpdateParameters are not caught here.
		/// </summary>
		private void GetTraceParameters()
		{
			TraceParameters parameters = null;
			try
			{
				if (baseService != null)
					parameters = baseService.GetProfileTraceParameters(componentID);
			}
			catch (Exception e)
			{
				EventLogWrite(componentName + "@" + HostingHelper.GetInstanceFromContext()
					+ Environment.NewLine + "Failed to get trace parameters!"
					+ Environment.NewLine + e.Message);

				parameters = new TraceParameters();
				parameters.level = Level.debug;
				parameters.UseFile = true;
				parameters.FilePath = Environment.GetEnvironmentVariable(@"TEMP");
			}

			if (parameters != null)
				UpdateParameters(parameters);
		}

		private void traceClientEntity_OnEntityRegistered(object sender, EventArgs e)
		{
			GetTraceParameters();
		}

		/// <summary>
		/// Registers the notifications with the given notifier service,
		/// or unregisters them from the current one when it is null.
		/// </summary>
		/// <param name="notservice">The interface where the notifier service will be registered at</param>
		public void NotifierRegistration(INotifierService notservice)
		{
			if (notservice == null)
			{
				if (this.notifierService != null && this.traceClientEntity != null)
					this.traceClientEntity.UnregisterEntity(this.notifierService, true);

				this.notifierService = notservice;
			}
			else
			{
				lock (this)
					if (notservice != this.notifierService)
						this.registerRequested = false;

				this.notifierService = notservice;
				NotifierRegistration();
			}
		}

		public TraceParameters Parameters { get { return traceParameters; } }
		public int ComponentID { get { return componentID; } }

		/// <summary>
		/// LogInfo samples the thread-pool counts and the instance context on the calling thread
		/// when the line is created.
		/// </summary>
		protected override TraceClientBase.BaseLogInfo CreateLogInfo(Level level, string toWrite)
		{
			return new TraceClient.LogInfo(level, toWrite);
		}

		protected override TraceClientBase.BaseLogInfo CreateLogInfo(Level level, object[] toWrite)
		{
			return new TraceClient.LogInfo(level, toWrite);
		}

		/// <summary>
		/// Lines whose ToWrite is null are dropped for every sink. The memory copy receives only
		/// lines whose level is at or below the configured level.
		/// </summary>
		protected override void WriteLine(TraceClientBase.BaseLogInfo info)
		{
			if (info.ToWrite == null)
				return;

			base.WriteLine(info);

			if (this.traceServiceListener != null
				&& info.Level <= this.traceParameters.level)
			{
				try
				{
					var toWrite = info.GenerateLine();
					this.traceServiceListener.WriteLine(toWrite);
				}
				catch (Exception e)// to make sure to many exceptions don't happen!
				{
					// Dropping the listener stops every later line, including the two logged
					// below, from reaching it. Memory tracing then stays off unless
					// UpdateParameters creates a new listener.
					this.traceServiceListener = null;
					WriteAll(Level.advanced, new object[] {e.ToString()});
					WriteAll(Level.advanced, new object[] {
						"Memory trace is now unavailable" });
				}
			}
		}

		/// <summary>
		/// Asks the base service for a report ID and, when one is returned, records it before
		/// dumping all memory segments. This makes OnTraceDumper ignore, once, a dump notification
		/// that carries the same ID. Nothing happens without both a listener and a base service.
		/// </summary>
		public void Report()
		{
			if (this.traceServiceListener != null && baseService != null)
			{
				var reportID = this.baseService.Report(componentName);
				if (reportID != null)
				{
					lock (this.reportIDs)
						this.reportIDs.Add(reportID);

					this.traceServiceListener.Report(reportID, this.componentName, this.baseService);
				}
			}
		}

		/// <summary>
		/// Logs the acronym legend at info level, then runs myCaller with this client as its
		/// argument through AsyncHelper.FireAndForget. Failures go to both the event log and the
		/// trace.
		/// </summary>
		public override void WriteHeader()
		{
			try
			{
				WriteAll(Level.info, new object[] { Acronym.Legend() });

				if (myCaller != null)
					AsyncHelper.FireAndForget(myCaller, new object[] {this});
			}
			catch (Exception e)
			{
				EventLogWrite(componentName + Environment.NewLine + "TraceClient failed to write header!" + Environment.NewLine + e.Message);
				WriteAll(Level.advanced,
				   new object[] { "TraceClient->WriteHeader", Environment.NewLine, e, Environment.NewLine, e.StackTrace });
			}
		}

		/// <summary>
		/// Unregisters and disposes the notifier entity under the system context, then restores the
		/// caller's instance context. Nulling the field makes a second Dispose skip the entity
		/// work.
		/// </summary>
		public override void Dispose()
		{
			lock (traceMutex)
			{
				if (this.traceClientEntity != null)
				{
					var saved = HostingHelper.GetInstanceFromContext();
					HostingHelper.SetSystemContext();

					if (notifierService != null && this.traceClientEntity != null)
						this.traceClientEntity.UnregisterEntity(this.notifierService, true);

					if (this.traceClientEntity != null)
						this.traceClientEntity.Dispose();

					HostingHelper.SetInstanceContext(saved);
				}

				this.traceClientEntity = null;
				base.Dispose();
			}
		}

		#region LogInfo
		protected class LogInfo : BaseLogInfo
		{
			public int AvailThreads { get; private set; }
			public int IOThreads { get; private set; }
			public string Instance { get; private set; }

			public LogInfo(Level level, string toWrite)
				: base(level, toWrite)
			{
				 
				int availThreads, IOThreads;
				System.Threading.ThreadPool.GetAvailableThreads(out availThreads, out IOThreads);
				this.AvailThreads = availThreads;
				this.IOThreads = IOThreads;
				this.Instance = HostingHelper.GetInstanceFromContext();
			}

			public LogInfo(Level level, object[] toWrite)
				: base(level, toWrite)
			{
								
				int availThreads, IOThreads;
				System.Threading.ThreadPool.GetAvailableThreads(out availThreads, out IOThreads);
				this.AvailThreads = availThreads;
				this.IOThreads = IOThreads;

				this.Instance = HostingHelper.GetInstanceFromContext();
			}

			/// <summary>
			/// After the base header it appends the available worker and I/O thread counts, each
			/// left-padded to 4. Only when WorkDispatcher is initialized does it add executing
			/// threads and total threads. Last comes the instance name fitted to exactly 15
			/// characters: "abc" gains 12 spaces, and a 20-character name keeps its first 15.
			/// </summary>
			protected override StringBuilder LineHeader(bool withDate)
			{
				var builder = base.LineHeader(withDate);
				builder.Append(AvailThreads.ToString().PadLeft(4)).Append(" ")
					.Append(this.IOThreads.ToString().PadLeft(4)).Append(" ");
				// Calling WorkDispatcher's static methods might fail because we might get called when
				// the hosting service is not a workdispatcher. In that case WorkDispatcher is not inited
				// so we would skip this.
				if (WorkDispatcher.IsInited())
				{
					builder.Append(WorkDispatcher.GetThreadsInExecution().ToString().PadLeft(4)).Append("/")
						.Append(WorkDispatcher.GetThreadCount().ToString().PadRight(5));
				}
				builder.Append(Instance.PadRight(15).Substring(0,15)).Append(" ");
				return builder;
			}
		} 
		#endregion
    }

	/// <summary>
	/// Notifier entity for a trace client, registered as a non-redundant object reference and named
	/// after its component, so "Router" becomes "Router(TC)".
	/// </summary>
	public class TraceClientEntity : Entity
	{
		private readonly string componentName = "default";

		public TraceClientEntity(string componentName, TraceClientBase tracer)
			: base(SubscriberType.NonRedundantObjectRef, tracer)
		{
			this.componentName = componentName;
		}

		public override string GetName()
		{
			return componentName + "(TC)";
		}
	}
}
