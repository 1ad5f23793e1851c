/*
 * Appends lines to a single error.log in the Logs folder and serializes writers across processes
 * with a named system mutex. Write holds the mutex briefly and renames the file once it reaches
 * the configured size. It then hands renamed files to a background pass that adds them to per-day
 * zip archives and deletes them. Failures are reported to the event log once, until a write
 * succeeds again.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Security.AccessControl;
using System.Text;
using System.Threading;
using Dortarix.Tools.Remoting;
using ICSharpCode.SharpZipLib.Zip;

namespace Dortarix.Tools.Trace
{
	public class TraceError : IDisposable
	{
		public delegate void WriteLineToErrorLog(string message);

		private delegate void ZipErrorLogDelegate(string directoryName, string zipPassword);

		private readonly string componentName;

		private readonly string directoryName;

		private readonly string fileName;

		private readonly string zipPassword;

		/// <summary>
		/// Size limit in megabytes; a value of zero or below turns rotation off.
		/// </summary>
		private readonly int maxFileSize = -1;

		/// <summary>
		/// Time used to name the next rotated file; MinValue until the first write.
		/// </summary>
		private DateTime fileCreatedDate = DateTime.MinValue;

		private readonly object zippingMutex = new object();

		private Mutex fileMutex;

		/// <summary>
		/// Set after a failure is reported, so later failures stay quiet until a successful write
		/// clears it.
		/// </summary>
		private bool writeError;

		public TraceError(string filePath, string componentName)
		{
			this.componentName = componentName;
			// If the mutex cannot be opened or created, fileMutex stays null and every Write
			// returns at once.
			CreateMutex();
			directoryName = Path.GetDirectoryName(filePath + "\\Logs\\");
			if (directoryName != null && !Directory.Exists(directoryName))
			{
				Directory.CreateDirectory(directoryName);
			}
			fileName = directoryName + "\\error.log";
		}

		public TraceError(string filePath, string componentName, int maxFileSize, string zipPassword)
			: this(filePath, componentName)
		{
			this.maxFileSize = maxFileSize;
			this.zipPassword = zipPassword;
		}

		/// <summary>
		/// Opens the shared named mutex, or creates it with full control for the account resolved
		/// from SID S-1-1-0. If another process creates it in between, createdNew is false and
		/// fileMutex is set to null, which leaves this instance without error logging.
		/// </summary>
		private bool CreateMutex()
		{
			bool createdNew = false;
			try
			{
				fileMutex = Mutex.OpenExisting("Dortarix.ErrorLog");
			}
			catch (WaitHandleCannotBeOpenedException)
			{
				createdNew = true;
			}
			catch (UnauthorizedAccessException ex)
			{
				System.Console.WriteLine("Unauthorized access: {0}", ex.Message);
				return false;
			}
			if (createdNew)
			{
				MutexSecurity mutexSecurity = new MutexSecurity();
				MutexAccessRule rule = new MutexAccessRule(SidHelper.SidToName("S-1-1-0"), MutexRights.FullControl, AccessControlType.Allow);
				mutexSecurity.AddAccessRule(rule);
				fileMutex = new Mutex(initiallyOwned: false, "Dortarix.ErrorLog", out createdNew, mutexSecurity);
				if (!createdNew)
				{
					fileMutex = null;
				}
				return createdNew;
			}
			return true;
		}

		private void ZipErrorLogAsync(string directoryName, string zipPassword)
		{
			lock (zippingMutex)
			{
				if (!Directory.Exists(directoryName))
				{
					return;
				}
				DirectoryInfo directoryInfo = new DirectoryInfo(directoryName);
				FileInfo[] files = directoryInfo.GetFiles("error.*.log");
				if (files.Length == 0)
				{
					return;
				}
				string text = directoryName + "\\_";
				ZipFile zipFile = null;
				FileStream fileStream = null;
				FileInfo[] array = files;
				foreach (FileInfo fileInfo in array)
				{
					try
					{
						// Rotated names have the form "error.D_T#H.log". Cutting at the last '_'
						// gives "error.D", so files that share D go into "_error.D.zip". A name
						// without '_' ends the whole pass.
						int num = fileInfo.Name.LastIndexOf("_");
						if (num < 0)
						{
							break;
						}
						string text2 = text + fileInfo.Name.Substring(0, num) + ".zip";
						fileStream = new FileStream(text2, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None);
						try
						{
							FileSecurity fileSecurity = new FileSecurity();
							fileSecurity.AddAccessRule(new FileSystemAccessRule(SidHelper.SidToName("S-1-1-0"), FileSystemRights.FullControl, AccessControlType.Allow));
							// The access rule is applied to the log file; errors are ignored.
							fileInfo.SetAccessControl(fileSecurity);
						}
						catch
						{
						}
						zipFile = fileStream.Length == 0 ? ZipFile.Create(fileStream) : new ZipFile(fileStream);
						if (!string.IsNullOrEmpty(zipPassword))
						{
							zipFile.Password = zipPassword;
						}
						zipFile.BeginUpdate();
						zipFile.Add(fileInfo.FullName, fileInfo.Name);
						zipFile.CommitUpdate();
						// The file is deleted only after the commit; a file that fails stays for a
						// later pass.
						fileInfo.Delete();
					}
					catch (System.Exception)
					{
						if (zipFile != null && zipFile.IsUpdating)
						{
							zipFile.AbortUpdate();
						}
					}
					finally
					{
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

		public void Dispose()
		{
			lock (zippingMutex)
			{
				if (fileMutex != null)
				{
					fileMutex.Close();
					fileMutex = null;
				}
			}
		}

		private void HandleException(System.Exception ex)
		{
			string eventSource = Define.EventSource;
			string text = componentName + Environment.NewLine + ex.Message;
			EventLogEntryType warning = EventLogEntryType.Warning;
			EventViewer.WriteEntry(eventSource, text, warning);
			string eventSource2 = Define.EventSource;
			string text2 = componentName + Environment.NewLine + ex.StackTrace;
			EventLogEntryType warning2 = EventLogEntryType.Warning;
			EventViewer.WriteEntry(eventSource2, text2, warning2);
		}

		private void HandleExceptionEx(System.Exception ex)
		{
			if (!writeError)
			{
				writeError = true;
				HandleException(ex);
			}
		}

		public void WriteLine(string toWrite)
		{
			Write(new StringBuilder(toWrite).Append(Environment.NewLine).ToString());
		}

		public void Write(string toWrite)
		{
			if (fileMutex == null)
			{
				return;
			}
			bool flag = false;
			try
			{
				bool flag2 = false;
				try
				{
					// Waits at most 50 ms. An AbandonedMutexException means this thread now owns
					// the mutex, so it releases it and waits once more. If the mutex is still not
					// held, the text is dropped.
					flag = fileMutex.WaitOne(50, exitContext: true);
				}
				catch (AbandonedMutexException)
				{
					fileMutex.ReleaseMutex();
					flag2 = true;
				}
				if (!flag && flag2)
				{
					flag = fileMutex.WaitOne(50, exitContext: true);
				}
				if (flag)
				{
					if (maxFileSize > 0 && File.Exists(fileName))
					{
						FileInfo fileInfo = new FileInfo(fileName);
						// For example, maxFileSize 5 rotates at 5,242,880 bytes. The file is
						// renamed to error.<yyyyMMdd_HHmmss>#<AppDomain hash>.log, using the time
						// of the previous rotation or, the first time, the file's creation time.
						if (fileInfo.Length >= maxFileSize * 1024 * 1024)
						{
							DateTime dateTime = ((fileCreatedDate != DateTime.MinValue) ? fileCreatedDate : fileInfo.CreationTime);
							File.Move(fileName, directoryName + "\\error." + dateTime.ToString("yyyyMMdd_HHmmss") + "#" + AppDomain.CurrentDomain.GetHashCode() + ".log");
							AsyncHelper.FireAndForget(new ZipErrorLogDelegate(ZipErrorLogAsync), directoryName, zipPassword);
							fileCreatedDate = DateTime.Now;
						}
					}
					if (fileCreatedDate == DateTime.MinValue)
					{
						fileCreatedDate = DateTime.Now;
					}
					// Each call opens the file, appends the component name line and the text, and
					// closes it, so the file is not held between calls.
					using (StreamWriter streamWriter = File.AppendText(fileName))
					{
						streamWriter.WriteLine("{0}:", componentName);
						streamWriter.WriteLine(toWrite);
						streamWriter.Close();
					}
					writeError = false;
				}
			}
			catch (System.Exception ex)
			{
				HandleExceptionEx(ex);
			}
			finally
			{
				// Released only when this call acquired it; errors on release are ignored.
				if (flag)
				{
					try
					{
						fileMutex.ReleaseMutex();
					}
					catch (System.Exception)
					{
					}
				}
			}
		}
	}
}
