/*
 * Buffers log entries from any caller thread and writes them to a file listener and, for severe
 * levels, to a shared error log. Each write becomes a BaseLogInfo stamped with the caller's thread
 * and time. Enqueue either writes the entry at once or queues it for the Flush thread, which
 * drains the queue and flushes the listener after idle waits. InUpdateParameters must run first to
 * create the listener and to start or stop that thread, and Dispose stops the thread before
 * releasing the listener. Old .log files are moved into zip archives on a background call guarded
 * by zippingMutex.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.AccessControl;
using System.Text;
using System.Threading;
using Dortarix.Tools.Remoting;
using ICSharpCode.SharpZipLib.Zip;

namespace Dortarix.Tools.Trace
{
	public class TraceClientBase : IDisposable
	{
		public delegate void WriteAllDelegate(Level level, params object[] toWrite);

		private delegate void ZipOldFilesDelegate();

		/// <summary>
		/// Holds one entry's level, text, thread id and capture time; the text is either a ready
		/// string or an object array that is joined on first read.
		/// </summary>
		protected class BaseLogInfo
		{
			private string simpleWrite;

			private object[] complexWrite;

			public int ThreadID
			{
				get;
				private set;
			}

			public DateTime Date
			{
				get;
				private set;
			}

			public string ToWrite
			{
				get
				{
					// Joins the parts once and caches the result, then drops the array so its
					// objects can be collected. A part whose ToString throws is replaced by a
					// banner holding the exception, so the write does not fail.
					if (simpleWrite == null)
					{
						if (complexWrite == null)
						{
							return string.Empty;
						}
						StringBuilder stringBuilder = new StringBuilder();
						Object[] array = complexWrite;
						foreach (Object obj in array)
						{
							string text;
							try
							{
								text = ((obj == null) ? "null" : obj.ToString());
							}
							catch (Exception arg)
							{
								text = Environment.NewLine + Environment.NewLine + "-------------------------------" + Environment.NewLine + "Exception in trace file!!!! Ex: " + arg + Environment.NewLine + "-------------------------------" + Environment.NewLine + Environment.NewLine;
							}
							stringBuilder.Append(text);
						}
						simpleWrite = stringBuilder.ToString();
						complexWrite = null;
					}
					return simpleWrite;
				}
			}

			public Level Level
			{
				get;
				private set;
			}

			public BaseLogInfo(Level level, string toWrite)
			{
				// Thread and time are taken here, on the calling thread, so a queued entry keeps
				// the moment of the call rather than the moment it is written.
				ThreadID = AppDomain.GetCurrentThreadId();
				Date = DateTime.Now;
				simpleWrite = toWrite;
				complexWrite = null;
				Level = level;
			}

			public BaseLogInfo(Level level, object[] toWrite)
			{
				ThreadID = AppDomain.GetCurrentThreadId();
				Date = DateTime.Now;
				simpleWrite = null;
				complexWrite = toWrite;
				Level = level;
			}

			public string GenerateLine()
			{
				return GenerateLine(false);
			}

			public string GenerateLine(bool withDate)
			{
				StringBuilder stringBuilder = LineHeader(withDate);
				// Every line break in the text is followed by a copy of the header, so
				// continuation lines carry the same prefix; e.g. "a" newline "b" becomes
				// header+"a", newline, header+"b".
				return stringBuilder.Append(ToWrite.Replace(Environment.NewLine, Environment.NewLine + stringBuilder)).ToString();
			}

			protected virtual StringBuilder LineHeader(bool withDate)
			{
				// The level's value minus 700 indexes _levelString, so only values 700 to 704 map
				// to a letter (702 gives index 2, "W"). The thread id is right-aligned in six
				// columns.
				return new StringBuilder((!withDate) ? Date.ToString("HH:mm:ss.fff") : Date.ToString("dd-MM-yyyy HH:mm:ss.fff")).Append(" ").Append(_levelString[(int)(Level - 700)]).Append(" ")
					.Append(string.Format("{0,6}", ThreadID))
					.Append(" ");
			}
		}

		private const int MAX_LOG_PENDING_ITEMS = 1000;

		private Thread writterThread;

		private bool terminateFlushThread;

		private readonly object zippingMutex = new object();

		protected string componentName;

		protected TraceParameters traceParameters;

		protected TraceFileListener traceFileListener;

		protected TraceError traceError;

		protected static string[] _levelString = new string[5]
		{
			"O",
			"E",
			"W",
			"I",
			"V"
		};

		/// <summary>
		/// Pending entries for the Flush thread; Enqueue and Flush both lock the queue itself
		/// around every access.
		/// </summary>
		private readonly Queue<BaseLogInfo> logBuffer = new Queue<BaseLogInfo>();

		/// <summary>
		/// Set by Enqueue to wake Flush; disposeEvent wakes it for shutdown.
		/// </summary>
		private AutoResetEvent newLogLine = new AutoResetEvent(initialState: false);

		private AutoResetEvent disposeEvent = new AutoResetEvent(initialState: false);

		private const int MIN_TIME_EQUAL_MSG_EV = 60000;

		private const int MAX_ITEMS_IN_HANDLED_EXCEPTIONS = 20;

		/// <summary>
		/// Maps an exception message's hash code to the TickCount of its last report, for
		/// throttling in HandleException.
		/// </summary>
		private Dictionary<int, int> lastHandledExceptions = new Dictionary<int, int>();

		public static void WriteToEventViewer(string message, Exception ex = null)
		{
			EventViewer.WriteEntry("QuareVex", message + ((ex != null) ? (Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace) : ""), EventLogEntryType.Warning);
		}

		public TraceClientBase()
		{
		}

		/// <summary>
		/// With null parameters, no listener and no error log are created.
		/// </summary>
		public TraceClientBase(string componentName, TraceParameters traceConfigParameters)
		{
			this.componentName = componentName;
			traceParameters = new TraceParameters();
			if (traceConfigParameters != null)
			{
				InUpdateParameters(traceConfigParameters);
				traceError = new TraceError(traceConfigParameters.FilePath, componentName, traceConfigParameters.MaxFilesSizeMBytes, traceConfigParameters.ZipPassword);
			}
			// Archiving starts after the listener exists, so the pass can skip the file being
			// written.
			ZipOldFiles();
			System.Diagnostics.Trace.AutoFlush = true;
		}

		/// <summary>
		/// Returns the most recently created zip whose name, without its first character and its
		/// last two dot-separated parts, equals componentName. For example, "_Svc.1.zip" matches
		/// "Svc". Returns null when the directory is missing or nothing matches.
		/// </summary>
		public static FileInfo GetLatestZipFile(string directoryName, string componentName)
		{
			if (Directory.Exists(directoryName))
			{
				DirectoryInfo directoryInfo = new DirectoryInfo(directoryName);
				FileInfo[] files = directoryInfo.GetFiles("*.zip");
				if (files.Length == 0)
				{
					return null;
				}
				FileInfo fileInfo = null;
				FileInfo[] array = files;
				foreach (FileInfo fileInfo2 in array)
				{
					int num = fileInfo2.Name.LastIndexOf('.', fileInfo2.Name.LastIndexOf('.') - 1);
					if (num == -1 || !fileInfo2.Name.Substring(1, num - 1).Equals(componentName))
					{
						continue;
					}
					if (fileInfo == null)
					{
						fileInfo = fileInfo2;
						continue;
					}
					DateTime creationTime = fileInfo2.CreationTime;
					DateTime creationTime2 = fileInfo.CreationTime;
					if (DateTime.Compare(creationTime, creationTime2) > 0)
					{
						fileInfo = fileInfo2;
					}
				}
				return fileInfo;
			}
			return null;
		}

		protected void ZipOldFiles()
		{
			try
			{
				// Runs the archiving off the caller's thread; a failure to start it is ignored.
				AsyncHelper.FireAndForget(new ZipOldFilesDelegate(ZipOldFilesAsync));
			}
			catch (Exception)
			{
			}
		}

		private void ZipOldFilesAsync()
		{
			lock (zippingMutex)
			{
				// Archives are kept next to the logs, in the directory of FilePath\Logs\BootPath.
				string directoryName = Path.GetDirectoryName(traceParameters.FilePath + "\\Logs\\" + traceParameters.BootPath);
				if (directoryName == null || !Directory.Exists(directoryName))
				{
					return;
				}
				DirectoryInfo directoryInfo = new DirectoryInfo(directoryName);
				FileInfo[] files = directoryInfo.GetFiles("*.log");
				if (files.Length == 0)
				{
					return;
				}
				ZipFile zipFile = null;
				FileStream fileStream = null;
				FileInfo[] array = files;
				foreach (FileInfo fileInfo in array)
				{
					try
					{
						// The file the listener is currently writing is left alone.
						if (traceFileListener != null && traceFileListener.FileName == fileInfo.FullName)
						{
							continue;
						}
						try
						{
							// Opening with FileShare.None only checks whether another writer holds
							// the file. It is closed at once, and a busy file is skipped until a
							// later pass.
							fileStream = File.Open(fileInfo.FullName, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
						}
						catch (Exception)
						{
							continue;
						}
						finally
						{
							if (fileStream != null)
							{
								fileStream.Close();
								fileStream = null;
							}
						}
						// The component name is the text before the first dot. The newest zip for
						// that component is reused unless it is over 2,000,000,000 bytes.
						string directoryName2 = fileInfo.Name.Substring(0, fileInfo.Name.IndexOf('.'));
						FileInfo latestZipFile = GetLatestZipFile(directoryName, directoryName2);
						string text;
						if (latestZipFile == null || latestZipFile.Length > 2000000000)
						{
							// A new archive is named from the log name up to its last '#',
							// prefixed with '_'; e.g. "Svc.1#2.log" goes into "_Svc.1.zip". A log
							// without '#' is skipped when no usable zip exists.
							int num = fileInfo.Name.LastIndexOf("#");
							if (num < 0)
							{
								continue;
							}
							text = directoryName + "\\_" + fileInfo.Name.Substring(0, num) + ".zip";
						}
						else
						{
							text = directoryName + "\\" + latestZipFile.Name;
						}
						fileStream = new FileStream(text, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None);
						try
						{
							FileSecurity fileSecurity = new FileSecurity();
							// Grants full control to the account resolved from SID S-1-1-0; if
							// this fails, archiving still goes on.
							fileSecurity.AddAccessRule(new FileSystemAccessRule(SidHelper.SidToName("S-1-1-0"), FileSystemRights.FullControl, AccessControlType.Allow));
							fileStream.SetAccessControl(fileSecurity);
						}
						catch
						{
						}
						// An empty stream gets a new archive; otherwise the existing archive is
						// opened for update.
						zipFile = fileStream.Length == 0 ? ZipFile.Create(fileStream) : new ZipFile(fileStream);
						if (!string.IsNullOrEmpty(traceParameters.ZipPassword))
						{
							zipFile.Password = traceParameters.ZipPassword;
						}
						zipFile.BeginUpdate();
						zipFile.Add(fileInfo.FullName, fileInfo.Name);
						zipFile.CommitUpdate();
						// The log is deleted only after the commit succeeds. On any error the
						// update is aborted and the log stays for the next pass.
						fileInfo.Delete();
					}
					catch (Exception)
					{
						if (zipFile != null && zipFile.IsUpdating)
						{
							zipFile.AbortUpdate();
						}
					}
					finally
					{
						// The stream and the archive are closed after each file, so every log gets
						// its own open, update and close cycle.
						if (fileStream != null)
						{
							fileStream.Close();
							fileStream = null;
						}
						if (zipFile != null)
						{
							zipFile.Close();
							zipFile = null;
						}
					}
				}
			}
		}

		protected virtual void UpdateParameters(TraceParameters inTraceParameters)
		{
			InUpdateParameters(inTraceParameters);
		}

		/// <summary>
		/// The current UseFile decides the branch. If a file was already in use, the existing
		/// listener is reused and gets a new header only when its UpdateParameters returns true. If
		/// no file was in use, turning one on creates a listener and always writes the header.
		/// </summary>
		private void InUpdateParameters(TraceParameters inTraceParameters)
		{
			try
			{
				if (traceParameters.UseFile)
				{
					traceParameters = inTraceParameters;
					if (inTraceParameters.UseFile)
					{
						if (traceFileListener == null)
						{
							traceFileListener = new TraceFileListener(inTraceParameters, componentName, this);
						}
						if (traceFileListener.UpdateParameters(inTraceParameters))
						{
							WriteHeader();
						}
					}
					else
					{
						if (traceFileListener != null)
						{
							traceFileListener.Dispose();
						}
						traceFileListener = null;
					}
				}
				else
				{
					traceParameters = inTraceParameters;
					if (inTraceParameters.UseFile)
					{
						traceFileListener = new TraceFileListener(inTraceParameters, componentName, this);
						WriteHeader();
					}
					else
					{
						traceFileListener = null;
					}
				}
				// The writer thread is started only once. Turning separate-thread writing off
				// signals the thread, waits up to one second, and aborts it if it is still
				// running.
				if (inTraceParameters.WriteInSeparatedThread)
				{
					if (writterThread == null)
					{
						disposeEvent.Reset();
						terminateFlushThread = false;
						writterThread = new Thread(Flush);
						writterThread.Start();
					}
					return;
				}
				if (writterThread != null)
				{
					terminateFlushThread = true;
					disposeEvent.Set();
					if (!writterThread.Join(1000))
					{
						writterThread.Abort();
					}
					writterThread = null;
				}
			}
			catch (Exception)
			{
				// If setup failed and left no listener, a running writer thread is stopped the
				// same way.
				if (traceFileListener == null && writterThread != null)
				{
					terminateFlushThread = true;
					disposeEvent.Set();
					if (!writterThread.Join(1000))
					{
						writterThread.Abort();
					}
					writterThread = null;
				}
			}
		}

		protected virtual BaseLogInfo CreateLogInfo(Level level, string toWrite)
		{
			return new BaseLogInfo(level, toWrite);
		}

		protected virtual BaseLogInfo CreateLogInfo(Level level, object[] toWrite)
		{
			return new BaseLogInfo(level, toWrite);
		}

		[Obsolete("Use WriteAll instead")]
		public void WriteLine(Level level, string format, params object[] args)
		{
			string toWrite = string.Format(format, args);
			WriteLine(level, toWrite);
		}

		/// <summary>
		/// Passes the parts on unformatted; they are joined into text only when ToWrite is first
		/// read, usually on the writer thread.
		/// </summary>
		public virtual void WriteAll(Level level, params object[] toWrite)
		{
			Enqueue(CreateLogInfo(level, toWrite));
		}

		[Obsolete("Use WriteAll instead, without String.Format")]
		public virtual void WriteLine(Level level, string toWrite)
		{
			Enqueue(CreateLogInfo(level, toWrite));
		}

		public virtual void WriteLine(int level, string toWrite)
		{
			Enqueue(CreateLogInfo((Level)level, toWrite));
		}

		protected void Enqueue(BaseLogInfo info)
		{
			// In separate-thread mode, entries beyond 1000 pending are dropped silently; otherwise
			// the caller writes synchronously.
			if (traceParameters.WriteInSeparatedThread)
			{
				lock (logBuffer)
				{
					if (logBuffer.Count >= 1000)
					{
						return;
					}
					logBuffer.Enqueue(info);
				}
				// newLogLine is null after Dispose, so a late write is queued but does not wake
				// the writer.
				if (newLogLine != null)
				{
					newLogLine.Set();
				}
			}
			else
			{
				WriteLine(info);
			}
		}

		internal void HandleException(Exception ex)
		{
			// Reports each message at most once per 60 seconds, keyed by the message's hash code.
			// When a new key arrives while more than 20 keys are held, entries older than 60
			// seconds are pruned first.
			int num = ex.Message.GetHashCode();
			bool flag = lastHandledExceptions.ContainsKey(num);
			if (flag && Environment.TickCount - lastHandledExceptions[num] < 60000)
			{
				return;
			}
			if (flag)
			{
				lastHandledExceptions[num] = Environment.TickCount;
			}
			else
			{
				if (lastHandledExceptions.Count > 20)
				{
					lastHandledExceptions = (from x in lastHandledExceptions
						where Environment.TickCount - x.Value < 60000
						select x).ToDictionary((KeyValuePair<int, int> x) => x.Key, (KeyValuePair<int, int> x) => x.Value);
				}
				lastHandledExceptions.Add(num, Environment.TickCount);
			}
			EventViewerWriteEntry(ex.Message);
			EventViewerWriteEntry(ex.StackTrace);
		}

		private void EventViewerWriteEntry(string text)
		{
			string eventSource = Define.EventSource;
			string text2 = componentName + Environment.NewLine + text;
			EventLogEntryType warning = EventLogEntryType.Warning;
			EventViewer.WriteEntry(eventSource, text2, warning);
		}

		private void Flush()
		{
			WaitHandle[] handles = new AutoResetEvent[2]
			{
				newLogLine,
				disposeEvent
			};
			while (!terminateFlushThread)
			{
				try
				{
					// Waits up to 2 seconds for a new line or for shutdown. WaitAny returns
					// WaitHandle.WaitTimeout (258) on timeout, and only then is the listener
					// flushed.
					if (WaitHandle.WaitAny(handles, 2000) == 258 && traceFileListener != null)
					{
						traceFileListener.FlushLog();
					}
					// Drains the queue while holding the lock only for each dequeue, so callers
					// can keep enqueuing while lines are written.
					while (true)
					{
						BaseLogInfo info;
						lock (logBuffer)
						{
							if (logBuffer.Count == 0)
							{
								break;
							}
							info = logBuffer.Dequeue();
						}
						WriteLine(info);
					}
				}
				catch (Exception ex)
				{
					// An error in one pass is reported through the throttled event log path, and
					// the loop continues.
					HandleException(ex);
				}
			}
		}

		protected virtual void WriteLine(BaseLogInfo info)
		{
			if (info.ToWrite == null)
			{
				return;
			}
			string line;
			// Levels below WARNING also go, with a full date, to the error log on a background
			// call. If that fails, the error log is dropped for good.
			if (traceError != null && info.Level < Level.WARNING)
			{
				try
				{
					line = info.GenerateLine(withDate: true);
					AsyncHelper.FireAndForget(new TraceError.WriteLineToErrorLog(traceError.WriteLine), line);
				}
				catch (ThreadAbortException)
				{
					throw;
				}
				catch (Exception value)
				{
					EventLog.WriteEntry("QuareVex TraceClientBase", value.ToString());
					traceError = null;
				}
			}
			// The file gets only entries at or below the configured level, with a time-only
			// header. A failed write drops the listener, so later entries skip the file.
			if (traceFileListener == null || info.Level > traceParameters.level)
			{
				return;
			}
			try
			{
				line = info.GenerateLine(withDate: false);
				traceFileListener.WriteLine(line);
			}
			catch (ThreadAbortException)
			{
				throw;
			}
			catch (Exception value2)
			{
				EventLog.WriteEntry("QuareVex TraceClientBase", value2.ToString());
				traceFileListener = null;
			}
		}

		public virtual void WriteHeader()
		{
		}

		public void CxxDispose()
		{
			Dispose();
		}

		/// <summary>
		/// Order matters here. The writer thread is stopped before its wait handles are closed. The
		/// listener is disposed under zippingMutex so that an archiving pass does not run over it.
		/// </summary>
		public virtual void Dispose()
		{
			if (writterThread != null)
			{
				terminateFlushThread = true;
				disposeEvent.Set();
				if (!writterThread.Join(1000))
				{
					writterThread.Abort();
				}
				writterThread = null;
			}
			if (disposeEvent != null)
			{
				disposeEvent.Close();
				disposeEvent = null;
			}
			if (newLogLine != null)
			{
				newLogLine.Close();
				newLogLine = null;
			}
			lock (zippingMutex)
			{
				if (traceFileListener != null)
				{
					traceFileListener.Dispose();
				}
				traceFileListener = null;
				if (traceError != null)
				{
					traceError.Dispose();
				}
			}
		}

		/// <summary>
		/// Forwards to the listener, which exists only while file output is on.
		/// </summary>
		public void Rename(string componentName, string additional)
		{
			traceFileListener.Rename(componentName, additional);
		}
	}
}
