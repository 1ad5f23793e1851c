/*
 * Holds the settings for tracing as public fields plus the IsToFlush property. The class is marked
 * Serializable so the whole set can be serialized as one object.
 */
namespace Dortarix.Tools.Trace
{
    using System;

    [Serializable]
    public class TraceParameters
    {
        /// <summary>
        /// Sets tracing off, entity -1, 32 MB files, 30 days to keep, free disk space 10 and a null
        /// zip password. It chains through the obsolete twelve-argument constructor, so
        /// WriteInSeparatedThread ends up true.
        /// </summary>
        public TraceParameters()
            : this(Level.Off, false, 0, false, string.Empty, string.Empty, -1, 32, 30, 10, null, false)
        {
        }

        public TraceParameters(Level level, bool useTraceService, int traceTime, bool useFile, string filePath, string bootPath, int entityID, int maxFilesSizeMBytes, int maxDaysToKeep, int freeDiskSpace, string zipPassword, bool forceFlush, bool writeInSeparatedThread) 
        {
            this.level = level;
            this.UseTraceService = useTraceService;
            this.TraceTime = traceTime;
            this.UseFile = useFile;
            this.FilePath = filePath;
            this.BootPath = bootPath;
            this.EntityID = entityID;
            this.MaxFilesSizeMBytes = maxFilesSizeMBytes;
            this.MaxDaysToKeep = maxDaysToKeep;
            this.FreeDiskSpace = freeDiskSpace;
            this.ZipPassword = zipPassword;
            // forceFlush is stored in the IsToFlush property rather than in a field.
            this.IsToFlush = forceFlush;
            this.WriteInSeparatedThread = writeInSeparatedThread;
        }

		public bool IsToFlush { get; set; }

        /// <summary>
        /// Forwards with writeInSeparatedThread set to true.
        /// </summary>
        [Obsolete]
        public TraceParameters(Level level, bool useTraceService, int traceTime, bool useFile, string filePath, string bootPath, int entityID, int maxFilesSizeMBytes, int maxDaysToKeep, int freeDiskSpace, string zipPassword, bool forceFlush) 
            : this(level, useTraceService, traceTime, useFile, filePath, bootPath, entityID, maxFilesSizeMBytes, maxDaysToKeep, freeDiskSpace, zipPassword, forceFlush, true)
        {
        }

        /// <summary>
        /// Adds forceFlush false, then the twelve-argument overload adds writeInSeparatedThread
        /// true.
        /// </summary>
        [Obsolete]
        public TraceParameters(Level level, bool useTraceService, int traceTime, bool useFile, string filePath, string bootPath, int entityID, int maxFilesSizeMBytes, int maxDaysToKeep, int freeDiskSpace, string zipPassword) 
            : this(level, useTraceService, traceTime, useFile, filePath, bootPath, entityID, maxFilesSizeMBytes, maxDaysToKeep, freeDiskSpace, zipPassword, false)
        {
        }

        /// <summary>
        /// Lowercase field holding the trace Level; each constructor sets it.
        /// </summary>
        public Level level;

        public bool UseTraceService;

        public int TraceTime;

        public bool UseFile;

        public string FilePath;

        public string BootPath;

        public int EntityID;

        public int MaxFilesSizeMBytes;

        public int MaxDaysToKeep;

        public int FreeDiskSpace;

        public string ZipPassword;

        public bool WriteInSeparatedThread;
    }
}
