/*
 * Writes trace text to a per-component log file under a Logs folder, and starts a new file when
 * the day changes, when the written size passes a limit, when the folder is reconfigured, or when
 * the file is renamed. Each roll closes the current stream and hands the old file to a
 * fire-and-forget background task. That task adds the file to a zip archive, deletes the original,
 * prunes old logs by age and disk usage, and removes empty subfolders. Writes, flushes and stream
 * swaps serialize on the instance lock, while zipping serializes on a separate mutex that Dispose
 * also takes before its final synchronous zip and cleanup. Failures are reported to the owning
 * trace client.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Management;
using System.Security.AccessControl;
using System.Security.Cryptography;
using System.Threading;
using Dortarix.Tools.Remoting;
using ICSharpCode.SharpZipLib.Zip;
using Dortarix.Tools.TextUtil;

namespace Dortarix.Tools.Trace
{
    public class TraceFileListener
    {
        public const int FREEDISKSPACE = 10;  // mínimo livre em disco
        public const int MAXDAYSTOKEEP = 30;  // nº mínimo de dias com logs
        public const int MAXFILESIZEMBYTES = 32; // máximo em Mbytes da dimensão dos logs
        /// <summary>
        /// Bytes per megabyte (1024 × 1024); the configured size limit is multiplied by it, so 32
        /// gives 33554432 bytes.
        /// </summary>
        public const int MBYTES = 1048576;
        /// <summary>
        /// An existing zip archive is reused only while it is smaller than this many bytes;
        /// otherwise a new archive is started.
        /// </summary>
        public const int MAX_ZIP_FILE_SIZE = 2000000000;

        public string FileName { get { return fileName; } }

        private int freeDiskSpace = FREEDISKSPACE; // mínimo livre em disco
        /// <summary>
        /// Files whose last write is at least this many whole days old are deleted regardless of
        /// free space.
        /// </summary>
        private int maxDaysToKeep = MAXDAYSTOKEEP; // nº mínimo de dias com logs
        private long maxFilesSizeBytes = (MAXFILESIZEMBYTES * MBYTES); // máximo em Mbytes da dimensão dos logs

        /// <summary>
        /// Timestamp part of both log and zip names; GetZipFileDate reads the first eight
        /// characters of it back as year, month and day.
        /// </summary>
        private const string LOG_DATE_FORMAT = "yyyyMMdd_HHmmss";
        private const string Logs_DIRECTORY = "Logs";

        private string componentName;
        private readonly TraceClientBase traceClientRef;
        private string bootPath;
        private string fileName;
        private string filePath;
        /// <summary>
        /// Running count of characters written to the current file, compared against
        /// maxFilesSizeBytes and reset when the stream is closed.
        /// </summary>
        private long fileSizeBytes;
        /// <summary>
        /// Calendar day of the current file; Write compares it with today to detect a date change.
        /// </summary>
        private System.DateTime lastDateTime;
        private StreamWriter stream;
        private bool writeError;
        /// <summary>
        /// Last archive name written by ZipFile or computed by Rename; the date embedded in it
        /// decides whether the latest existing archive can be reused.
        /// </summary>
        private string zipFileName;
        private string zipPassword;
        private System.DateTime fileCreatedDate;
        /// <summary>
        /// When set, every Write flushes at once instead of leaving data buffered in the writer.
        /// </summary>
        private bool isToFlush;

        public TraceFileListener(TraceParameters traceP, string componentName, TraceClientBase traceClientRef)
        {
            // With no parameters the instance stays unopened: no stream, no file name and no
            // cleanup task.
            if (traceP == null) { return; }

            isToFlush = traceP.IsToFlush;
            // Logs always go under FilePath\Logs\; bootPath is appended to this and the directory
            // part of the result becomes the actual log folder.
            filePath = traceP.FilePath + "\\" + Logs_DIRECTORY + "\\";
            bootPath = traceP.BootPath;
            maxFilesSizeBytes = traceP.MaxFilesSizeMBytes * MBYTES;
            maxDaysToKeep = traceP.MaxDaysToKeep;
            freeDiskSpace = traceP.FreeDiskSpace;
            zipPassword = traceP.ZipPassword;
            this.componentName = componentName;
            this.traceClientRef = traceClientRef;

            lastDateTime = System.DateTime.Now.Date;
            fileCreatedDate = System.DateTime.Now;
            // Opens with the timestamp taken just above, then starts a cleanup pass without
            // zipping so old files are pruned at startup.
            OpenFile(DateState.KEEP_DATE);
            LaunchThread(false);
        }

        private void HandleException(Exception ex)
        {
            traceClientRef.HandleException(ex);
        }

        /// <summary>
        /// Reports only the first failure of a run; Write clears writeError after a successful
        /// write, so a lasting error does not flood the trace client.
        /// </summary>
        private void HandleExceptionEx(Exception ex)
        {
            if (!writeError)
            {
                writeError = true;
                HandleException(ex);
            }
        }

        private enum DateState { CHANGE_DATE, KEEP_DATE };
        /// <summary>
        /// Creates the log folder if needed and opens the file for appending; CHANGE_DATE stamps
        /// the new file with the current time, while KEEP_DATE reuses fileCreatedDate. Errors are
        /// reported and rethrown, so inside Write they land in its handler with stream left null
        /// and the next Write retries the open.
        /// </summary>
        private void OpenFile(DateState state)
        {
            try
            {
                string directoryName = Path.GetDirectoryName(filePath + bootPath);

                // criar directories se não existirem
                if (directoryName != null && !Directory.Exists(directoryName))
                {
                    Directory.CreateDirectory(directoryName);
                }

                lock (this)
                {
                    if (state == DateState.CHANGE_DATE)
                    {
                        fileCreatedDate = System.DateTime.Now;
                    }
                    fileName = BuildFileName(directoryName, fileCreatedDate);
                    stream = File.AppendText(fileName);
                }
            }
            catch (Exception e)
            {
                HandleException(e);
                throw;
            }
        }

        private delegate void delegateHandleFiles(string fileName, string dir2Start, bool zip);
        /// <summary>
        /// Hands the current file name and log root to HandleFiles on a background task and returns
        /// at once; zip is false only for the startup pruning pass. The arguments are captured now,
        /// so callers must call this after closing the stream and before OpenFile replaces
        /// fileName.
        /// </summary>
        private void LaunchThread(bool zip)
        {
            try
            {
                AsyncHelper.FireAndForget(new delegateHandleFiles(HandleFiles), new object[] { fileName, filePath, zip });
            }
            catch (Exception e)
            {
                HandleExceptionEx(e);
            }
        }

        public void WriteLine(string toWrite)
        {
            Write(toWrite + Environment.NewLine);
        }

        public void FlushLog()
        {
            lock (this)
            {
                if (stream == null)
                {
                    return;
                }
                stream.Flush();
            }
        }

        public void Write(string toWrite)
        {
            lock (this)
            {
                try
                {
                    // Se o stream for null, quer dizer que a criação do stream falhou durante uma mudança de dia regista na anterior
                    // por outro lado verifica se o dia mudou para abandonar o ficheiro
                    if (stream == null)
                    {
                        // A previous reopen failed, so a fresh file is opened and given its
                        // header.
                        OpenFile(DateState.CHANGE_DATE);
                        if (traceClientRef != null)
                        {
                            traceClientRef.WriteHeader();
                        }
                        return;
                    }

                    DateTime toCompare = System.DateTime.Now.Date;
                    // Day change: record the new day, close the current file, queue it for
                    // zipping, then open a new file and write the header.
                    if (lastDateTime != toCompare)
                    {
                        lastDateTime = toCompare;
                        fileCreatedDate = toCompare;
                        CleanStream();
                        LaunchThread(true);
                        OpenFile(DateState.CHANGE_DATE);
                        if (traceClientRef != null)
                        {
                            traceClientRef.WriteHeader();
                        }
                    }

                    stream.Write(toWrite);
                    // Size is counted in characters written through this stream since it was
                    // opened; Rename carries the count over.
                    fileSizeBytes += toWrite.Length;
                    if (isToFlush)
                    {
                        stream.Flush();
                    }

                    // The size roll happens after the write, so a file can pass the limit by up to
                    // one message; the next write goes to the new file.
                    if (fileSizeBytes > maxFilesSizeBytes)
                    {
                        CleanStream();
                        LaunchThread(true);
                        OpenFile(DateState.CHANGE_DATE);
                        if (traceClientRef != null)
                        {
                            traceClientRef.WriteHeader();
                        }
                    }
                    // Marks a successful write so the next failure is reported again.
                    writeError = false;
                }
                catch (Exception ex)
                {
                    HandleExceptionEx(ex);
                }
            }
        }

        public bool UpdateParameters(TraceParameters traceP)
        {
            // Compares the effective log folder before and after the update; limits, password and
            // flush mode apply on the next write or cleanup, while only a change of folder moves
            // logging.
            string curDir = Path.GetDirectoryName(filePath + bootPath);
            string newDir = Path.GetDirectoryName(traceP.FilePath + "\\" + Logs_DIRECTORY + "\\" + traceP.BootPath);

            maxFilesSizeBytes = traceP.MaxFilesSizeMBytes * MBYTES;
            maxDaysToKeep = traceP.MaxDaysToKeep;
            freeDiskSpace = traceP.FreeDiskSpace;
            zipPassword = traceP.ZipPassword;
            isToFlush = traceP.IsToFlush;

            // The old file is closed and queued for zipping before the paths switch, because
            // LaunchThread captures fileName and filePath at call time. Returns true only when the
            // folder changed.
            if (curDir != null && curDir.CompareTo(newDir) != 0)
            {
                lock (this)
                {
                    CleanStream();
                    LaunchThread(true);
                    filePath = traceP.FilePath + "\\" + Logs_DIRECTORY + "\\";
                    bootPath = traceP.BootPath;
                    OpenFile(DateState.KEEP_DATE);
                    if (traceClientRef != null)
                    {
                        traceClientRef.WriteHeader();
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Reads the date from a name ending in .yyyyMMdd_HHmmss.zip: the text after the last dot
        /// is dropped, and the eight digits after the preceding dot give year, month and day. For
        /// '_svc.yyyyMMdd_HHmmss.zip' the slice starts right after '_svc.'. A null or empty name,
        /// or one without both dots, yields the current time; non-digits there make int.Parse
        /// throw.
        /// </summary>
        public static DateTime GetZipFileDate(string zipFileName)
        {
            System.DateTime zipFileTime = System.DateTime.Now;

            if (!string.IsNullOrEmpty(zipFileName))
            {
                int pos = zipFileName.LastIndexOf('.'); if (pos > 0)
                {
                    string dataS = zipFileName.Substring(0, pos);
                    pos = dataS.LastIndexOf('.') + 1;
                    if (pos > 0)
                    {
                        var year = int.Parse(dataS.Substring(pos, 4));
                        var month = int.Parse(dataS.Substring(pos + 4, 2));
                        var day = int.Parse(dataS.Substring(pos + 6, 2));
                        zipFileTime = new System.DateTime(year, month, day);
                    }
                }
            }
            return zipFileTime;
        }

        private DateTime GetZipFileDate()
        {
            return GetZipFileDate(zipFileName);
        }

        /// <summary>
        /// Closes and drops the stream and resets the size counter; close errors are ignored so a
        /// roll always proceeds. With no open stream it does nothing.
        /// </summary>
        private void CleanStream()
        {
            lock (this)
            {
                if (stream != null)
                {
                    try
                    {
                        stream.Close();
                    }
                    catch { }
                    stream = null;
                    fileSizeBytes = 0;
                }
            }
        }

        /// <summary>
        /// Takes zippingMutex first so it waits for any background zip in progress, then closes the
        /// file and zips and prunes on the calling thread; ZipFile takes the same mutex again,
        /// which a reentrant lock allows.
        /// </summary>
        public void Dispose()
        {
            lock (zippingMutex)
            {
                CleanStream();
                HandleFiles(fileName, filePath, true);
            }
        }

        /// <summary>
        /// Cleanup pass: optionally archive the closed file, then list logs by last write time,
        /// delete by age and disk usage, and finally remove subfolders left empty by the earlier
        /// steps.
        /// </summary>
        private void HandleFiles(string inFileName, string dir2Start, bool zip)
        {
            if (zip) { ZipFile(inFileName); }
            SortedList<System.DateTime, FileInfo> fileList = FileListFromDir(dir2Start);
            DeleteFiles(dir2Start, fileList);
            // depois de apagar possíveis ficheiros apaga também os possíveis directories destes que eventualmente estejam vazios
            DeleteSubDirs(dir2Start);
        }

        /// <summary>
        /// Serializes all archive writes, since background passes from consecutive rolls can
        /// overlap.
        /// </summary>
        private readonly object zippingMutex = new object();
        private void ZipFile(string inFileName)
        {
            lock (zippingMutex)
            {
                FileStream fs = null;
                ZipFile zf = null;

                try
                {
                    if (inFileName != null)
                    {
                        FileInfo fileInfo = new FileInfo(inFileName);

                        // verificar se os ficheiros estão a ocupar demasiado espaço em disco
                        long freeSpace = GetDriveFreeSpace(inFileName);
                        // The log must fit in the drive's free space before it is copied into an
                        // archive; otherwise the exception is reported and the log stays unzipped.
                        if (fileInfo.Length > freeSpace)
                        {
                            throw new Exception("Insufficient disk space.");
                        }

                        // The latest archive for this component is reused only if it is under
                        // MAX_ZIP_FILE_SIZE and was created on both the date in the previous
                        // archive name and the log's creation date; otherwise a new archive named
                        // after the log's creation date is made.
                        System.DateTime zipFileTime = GetZipFileDate();
                        string directoryName = Path.GetDirectoryName(filePath + bootPath);
                        var ziFileInfo = TraceClientBase.GetLatestZipFile(directoryName, componentName);
                        if (ziFileInfo != null && ziFileInfo.Length < MAX_ZIP_FILE_SIZE && ziFileInfo.CreationTime.Date.CompareTo(zipFileTime.Date) == 0 &&
                            ziFileInfo.CreationTime.Date.CompareTo(fileInfo.CreationTime.Date) == 0)
                        {
                            zipFileName = directoryName + "\\" + ziFileInfo.Name;
                        }
                        else
                        {
                            zipFileName = BuildZipFileName(directoryName, fileInfo.CreationTime.Date);
                        }

                        // Opened exclusively; an empty stream means a new archive must be created,
                        // otherwise the existing one is opened so the entry is appended.
                        fs = new FileStream(zipFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None);

                        zf = fs.Length == 0 ? ICSharpCode.SharpZipLib.Zip.ZipFile.Create(fs) : new ZipFile(fs);
                        if (!string.IsNullOrEmpty(zipPassword))
                        {
                            zf.Password = zipPassword;
                        }
                        zf.BeginUpdate();

                        // The entry keeps only the bare file name, and the log is deleted only
                        // after the commit succeeds.
                        zf.Add(inFileName, fileInfo.Name);
                        zf.CommitUpdate();
                        fileInfo.Delete();
                    }
                }
                catch (Exception exp)
                {
                    HandleException(exp);
                }
                finally
                {
                    if (fs != null)
                    {
                        fs.Close();
                    }
                    if (zf != null)
                    {
                        zf.Close();
                    }
                }
            }
        }

        /// <summary>
        /// Adds the folder's files keyed by last write time; a file whose timestamp matches one
        /// already listed throws ArgumentException and is skipped, so it is neither counted nor
        /// deleted in this pass. An unreadable folder adds nothing.
        /// </summary>
        private static void FileListFromDirEx(DirectoryInfo dirInfo, SortedList<System.DateTime, FileInfo> fileList)
        {
            FileInfo[] fileInfoLst = null;
            try
            {
                fileInfoLst = dirInfo.GetFiles();
            }
            catch { }
            if (fileInfoLst != null)
            {
                foreach (var fileInfo in fileInfoLst)
                {
                    try
                    {
                        fileList.Add(fileInfo.LastWriteTime, fileInfo);
                    }
                    catch (ArgumentException)
                    {

                    }
                }
            }
        }

        /// <summary>
        /// Collects files from the log root and its immediate subfolders only, not deeper levels,
        /// ordered oldest first.
        /// </summary>
        private SortedList<System.DateTime, FileInfo> FileListFromDir(string dir2Start)
        {
            var fileList = new SortedList<System.DateTime, FileInfo>();

            try
            {
                DirectoryInfo root = new DirectoryInfo(dir2Start);
                FileListFromDirEx(root, fileList);

                DirectoryInfo[] directories = null;
                try
                {
                    directories = root.GetDirectories();
                }
                catch { }

                if (directories != null)
                {
                    foreach (DirectoryInfo di in directories)
                    {
                        FileListFromDirEx(di, fileList);
                    }
                }
            }
            catch (Exception exp)
            {
                HandleException(exp);
            }

            return fileList;
        }

        // há prioridade para forçar o aumento do espaço livre em disco
        private void DeleteFiles(string dir2Start, SortedList<System.DateTime, FileInfo> fileList)
        {
            // Walks files oldest first: files at least maxDaysToKeep days old are always deleted,
            // and younger ones only while the free share of the disk is below freeDiskSpace
            // percent. Example: size 100 GB and free 5 GB give 5%, below 10, so the oldest young
            // file is deleted and its length added to free; once free reaches 10 GB the loop
            // stops.
            long size = 0;
            long free = 0;
            GetDiskSpace(dir2Start, ref size, ref free);

            System.DateTime toCompare = System.DateTime.Now;
            foreach (FileInfo fileInfo in fileList.Values)
            {
                try
                {
                    // nunca apagar ficheiros do dia de hoje!
                    if (fileInfo.LastWriteTime.Date == toCompare.Date)
                    {
                        // Because the list is sorted, reaching a file from today means every
                        // remaining file is from today or later.
                        break;
                    }

                    // delete files older than  'days' 
                    TimeSpan diff = toCompare.Subtract(fileInfo.LastWriteTime);
                    // diff.Days counts whole days, so with a limit of 30 a file 29.9 days old is
                    // kept.
                    if (diff.Days >= maxDaysToKeep)
                    {
                        free += fileInfo.Length;
                        fileInfo.Delete();
                    }
                    else
                    {
                        // If the disk size could not be read, only age-based deletion happens.
                        if (size == 0)
                        {
                            break;
                        }
                        // Integer percent; free is not queried again but grows by each deleted
                        // file's length.
                        long percFree = (free * 100) / size;
                        if (percFree >= freeDiskSpace)
                        {
                            break;
                        }
                        free += fileInfo.Length;
                        fileInfo.Delete();
                    }
                }
                catch { }
            }
        }

        /// <summary>
        /// Queries WMI Win32_LogicalDisk using the path's first character as the drive letter, so
        /// it expects a path like C:\...; on any failure size and free keep the values they came in
        /// with.
        /// </summary>
        private void GetDiskSpace(string dir2Start, ref long size, ref long free)
        {
            try
            {
                string diskId = dir2Start.Substring(0, 1);
                using (var disk = new ManagementObject("win32_logicaldisk.deviceid=\"" + diskId + ":\""))
                {
                    disk.Get();
                    size = long.Parse(disk["Size"].ToString());
                    free = long.Parse(disk["FreeSpace"].ToString());
                }
            }
            catch (Exception exp)
            {
                HandleException(exp);
            }
        }

        // apaga eventuais directorios que tenham ficado vazios devido ao zip ou a remoção de ficheiros...
        private void DeleteSubDirs(string dir2Start)
        {
            // Removes immediate subfolders of the log root that hold no files; Delete(false) fails
            // on a folder that still has subfolders, and that error is ignored.
            try
            {
                DirectoryInfo root = new DirectoryInfo(dir2Start);
                DirectoryInfo[] directories = null;
                try
                {
                    directories = root.GetDirectories();
                }
                catch { }
                if (directories == null) { return; }
                foreach (DirectoryInfo item in directories)
                {
                    FileInfo[] fileInfoLst = null;
                    try
                    {
                        fileInfoLst = item.GetFiles();
                    }
                    catch { }
                    if (fileInfoLst != null && fileInfoLst.Length == 0)
                    {
                        try
                        {
                            item.Delete(false);
                        }
                        catch { }
                    }
                }
            }
            catch (Exception exp)
            {
                HandleException(exp);
            }
        }

        /// <summary>
        /// Free bytes on the drive named by the path's first character; DriveInfo throws when that
        /// character is not a valid drive letter.
        /// </summary>
        private static long GetDriveFreeSpace(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                throw new Exception("Invalid directory path.");
            }

            var diskId = path.Substring(0, 1);
            DriveInfo driveInfo = new DriveInfo(diskId);
            if (driveInfo == null)
            {
                throw new Exception("Unable to get directory information.");
            }

            return driveInfo.TotalFreeSpace;
        }

        /// <summary>
        /// Changes the component or extra name of the live file, keeping current values for empty
        /// arguments: the stream is closed, the file is moved to the new name and reopened for
        /// append. Returns false after reporting any failure.
        /// </summary>
        public bool Rename(string componentName, string additionalName)
        {
            try
            {
                string directoryName = Path.GetDirectoryName(filePath + bootPath);

                // criar directories se não existirem
                if (directoryName != null && !Directory.Exists(directoryName))
                {
                    Directory.CreateDirectory(directoryName);
                }

                if (!string.IsNullOrEmpty(componentName) && componentName != this.componentName)
                {
                    this.componentName = componentName;
                }

                if (!string.IsNullOrEmpty(additionalName) && additionalName != this.additionalName)
                {
                    this.additionalName = additionalName;
                }

                string curFileName = fileName;

                lock (this)
                {
                    // The size count survives the close so the size limit keeps counting the moved
                    // file.
                    long tmp = fileSizeBytes;
                    CleanStream();
                    fileSizeBytes = tmp;

                    // BuildFileName draws a new unique ID, so the new name normally differs and
                    // the file is moved even when neither name changed.
                    fileName = BuildFileName(directoryName, fileCreatedDate);
                    // zipFileName now carries fileCreatedDate, which GetZipFileDate reads when
                    // this file is next archived.
                    zipFileName= BuildZipFileName(directoryName, fileCreatedDate);

                    // fazer a alteração
                    if (File.Exists(curFileName) && (curFileName.CompareTo(fileName) != 0))
                    {
                        File.Move(curFileName, fileName);
                    }

                    stream = File.AppendText(fileName);
                }
                return true;
            }
            catch (Exception e)
            {
                HandleException(e);
                return false;
            }
        }

        /// <summary>
        /// Extra name segment shared by log and zip names; it is sanitized on each use and written
        /// back.
        /// </summary>
        private string additionalName = string.Empty;
        /// <summary>
        /// Example: folder D, component 'svc' and no extra name give
        /// D\svc.&lt;yyyyMMdd_HHmmss&gt;#&lt;8 hex chars&gt;.log; with extra name 'a' it becomes
        /// D\svc.[a].&lt;stamp&gt;#&lt;id&gt;.log.
        /// </summary>
        private string BuildFileName(string directoryName, System.DateTime date)
        {
            additionalName = TextUtil.TextUtil.Parse2Filename(additionalName);
            return directoryName + "\\" + componentName + (string.IsNullOrEmpty(additionalName) ? "" : ".[" + additionalName + "]") + "." + date.ToString(LOG_DATE_FORMAT) + "#" + GetUniqueID(8) + ".log";
        }

        // This is called when the log file is zipped: no need for unique ID now
        private string BuildZipFileName(string directoryName, System.DateTime date)
        {
            // Gives, for example, D\_svc.[a].<stamp>.zip; the date segment stays last so
            // GetZipFileDate can parse it.
            additionalName = TextUtil.TextUtil.Parse2Filename(additionalName);
            return directoryName + "\\_" + componentName + (string.IsNullOrEmpty(additionalName) ? "" : ".[" + additionalName + "]") + "." + date.ToString(LOG_DATE_FORMAT) + ".zip";
        }

        /// <summary>
        /// First maxDigits hex digits of a new GUID with dashes removed (32 are available); on
        /// failure it falls back to the app domain's hash code, whose length can differ.
        /// </summary>
        private static string GetUniqueID(int maxDigits)
        {
            try
            {
                Guid g = System.Guid.NewGuid();
                return g.ToString().Replace("-", "").Substring(0, maxDigits);
            }
            catch (Exception)
            {
                return System.AppDomain.CurrentDomain.GetHashCode().ToString();
            }
        }
    }
}
