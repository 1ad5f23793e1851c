/*
 * Holds a serializable description of a log file, fixed at construction: its name, date and size
 * in bytes. ToString joins the three values as bracketed fields.
 */
using System;

namespace Dortarix.QuareVex.General
{
	[Serializable]
	public class LogFile
	{
		private readonly string fileName;
		public string FileName { get { return this.fileName; } }

		private readonly DateTime fileDate;
		public DateTime FileDate { get { return this.fileDate; } }

		private readonly long fileSize;
		public long FileSize { get { return this.fileSize; } }

		public LogFile(string fileName, DateTime fileDate, long fileSize)
		{
			this.fileName = fileName;
			this.fileDate = fileDate;
			this.fileSize = fileSize;
		}

		public override string ToString()
		{
			// FileDate is formatted with the current culture's default DateTime format.
			return "[" + FileName + "] [" + FileDate + "] [" + FileSize + " bytes]";
		}
	}
}
