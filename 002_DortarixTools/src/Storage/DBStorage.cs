/*
 * Wraps SQL Server work with retries for transient errors. A retry counter kept in CallContext is
 * shared by RetryDBOperation and Commit. Each transient failure increments it and sleeps with a
 * random or exponential backoff. The counter is reset when a non-transient error arrives or the
 * retry limit is hit. Callers catch SqlException and ask RetryDBOperation whether to run the
 * operation again. Commit calls itself after each retryable failure and rolls back before
 * rethrowing when it gives up.
 */
namespace Dortarix.Tools.Storage
{
    using System;
    using System.Data;
    using System.Data.SqlClient;
    using System.Reflection;
    using System.Runtime.Remoting.Messaging;
    using System.Threading;

    using Dortarix.Tools.Trace;
    
    // Serializable class for CallContext
    [Serializable]
    internal class LogicalCallContextData
    {
        /// <summary>
        /// Number of retries made so far in the current call context.
        /// </summary>
        public int dbRetryCount;

        public LogicalCallContextData(int dbRetryCount)
        {
            this.dbRetryCount = dbRetryCount;
        }
    }

    public class DBStorage
    {
        /// <summary>
        /// Connection string kept for derived classes.
        /// </summary>
        protected string dbConnection;

        public DBStorage(string dbConnection)
        {
            this.dbConnection = dbConnection;
            // Constructing a storage object resets the shared static counter for the current call
            // context, not a per-instance value.
            DBRetryCount = 0;
        }

        public static int DBRetryCount
        {
            get
            {
                // CallContext.SetData keeps the value with the current thread's call context, so
                // different threads count retries separately. When nothing is stored, the count is
                // 0.
                LogicalCallContextData lccData = 
                    (LogicalCallContextData)CallContext.GetData("DBRetryCount");
                if (lccData == null) return 0;
                return Convert.ToInt32(lccData.dbRetryCount);
            }
            set
            {
                // Each set stores a new wrapper object rather than changing the old one.
                CallContext.SetData("DBRetryCount", new LogicalCallContextData(value));
            }
        }

        public static bool RetryDBOperation(SqlException ex)
        {
            // Defaults to waits of up to 1000 ms for the short random delays and a limit of 10.
            return RetryDBOperation(ex, 1000, 10);
        }
        
        /// <summary> 
        /// Detects Transient (temporary) database errors
        /// http://msdn.microsoft.com/en-us/library/ff394106.aspx
        /// </summary> 
        /// <param name="e">SqlException to be processed</param> 
        /// <returns>True if the error was transient and can retry, false otherwise.</returns> 
        public static bool IsSQLExceptionTransient(SqlException e)
        {
            // -2 is the same number IsTimeout checks; any number not listed here is treated as not
            // worth retrying.
            switch (e.Number)
            {
                case -2:
                case 11:
                case 17:
                case 64:
                case 601:
                case 596:
                case 983:
                case 3906:
                case 4060:
                case 3930:
                case 40197:
                case 40501:
                case 40613:
                case 41301:
                case 41302:
                case 41305:
                case 41325:
                case 41839:
                case 49920:
                case 49918:
                case 49919:
                case 1205:
                    return true;
                default:
                    return false;
            }
        }

        public static bool IsToRetry(SqlException ex)
        {
            if (ex != null)
            {
                // A non-transient error ends the retry sequence, so the counter is reset here. A
                // null exception returns false and leaves the counter alone.
                bool toRetry = IsSQLExceptionTransient(ex);
                if (!toRetry)
                    DBRetryCount = 0;
                return toRetry;
            }

            return false;
        }

        public static bool RetryDBOperation(SqlException ex, int randomSleep, int maxRetries)
        {
            // checks for transient database errors
            if (IsToRetry(ex))
            {
                // The counter is raised before the limit check. With maxRetries 10, the ninth
                // failure still retries, and the tenth resets the counter and returns false, so
                // callers get at most maxRetries - 1 retries.
                DBRetryCount++;
                if (DBRetryCount == maxRetries)
                {
                    DBRetryCount = 0;
                    return false;
                }

                // Attempts 1 to 4 wait a random 0 to randomSleep ms, which is up to 1000 ms by
                // default.
                if (DBRetryCount < 5)
                {
                    Thread.Sleep(Convert.ToInt32(new Random().NextDouble() * randomSleep));
                }
                else
                {
                    // <http://en.wikipedia.org/wiki/Exponential_backoff>
                    double delay = Math.Pow(2, (DBRetryCount - 3));
                    // From attempt 5, the base delay is 2^(count-3) seconds and the wait is a
                    // random value between half of it and all of it. Attempt 5 gives 4 s, so 2000
                    // to 4000 ms; attempt 9 gives 64 s, so 32 to 64 s.
                    TimeSpan ts = TimeSpan.FromSeconds(delay);
                    double tmd = ts.TotalMilliseconds;
                    double randomDelay = GetRandomNumber(tmd/2, tmd);
                    Thread.Sleep(Convert.ToInt32(randomDelay));
                }

                return true;
            }
            else
            {
                // Not retrying error message. Resetting retry counter
                DBRetryCount = 0;
                return false;
            }
        }

        private static double GetRandomNumber(double minimum, double maximum)
        {
            Random random = new Random();
            // Scales NextDouble's [0,1) range into [minimum, maximum).
            return random.NextDouble() * (maximum - minimum) + minimum;
        }
        
        public static bool IsTimeout(SqlException ex)
        {
            // Null-safe; -2 is also in the transient list above, so timeouts are retried.
            return ex != null && ex.Number == -2;
        }

        public static void Commit(SqlTransaction transaction, Dortarix.Tools.Trace.TraceClientBase tracer, int randomSleep = 1000, int maxRetries = 20)
        {
            try
            {
                transaction.Commit();
            }
            catch (SqlException ex)
            {
                if (tracer != null)
                    tracer.WriteAll(Dortarix.Tools.Trace.Level.Error, "DB: " + MethodBase.GetCurrentMethod().Name + ", Number: " + ex.Number + ", Exception: " + ex);
                // Uses the same counter and backoff as RetryDBOperation, so earlier failures in
                // this call context count toward maxRetries. The defaults here allow up to 19
                // retries.
                if (RetryDBOperation(ex, randomSleep, maxRetries))
                {
                    if (tracer != null)
                        tracer.WriteAll(Dortarix.Tools.Trace.Level.Info, "DB: RETRY OPERATION - " + MethodBase.GetCurrentMethod().Name);
                    // The retry runs inside this catch block, so an exception from the nested
                    // Commit goes straight to the caller and is not caught by this frame's other
                    // handlers.
                    Commit(transaction, tracer, randomSleep, maxRetries);
                }
                else
                {
                    RollbackTransaction(transaction, tracer);
                    throw;
                }
            }
            catch (InvalidOperationException ioex)
            {
                if (tracer != null)
                    tracer.WriteAll(Dortarix.Tools.Trace.Level.Error, "InvalidOperationException: " + MethodBase.GetCurrentMethod().Name + ", Exception: " + ioex);
                //Verify if connection was closed
                if (transaction.Connection == null)
                {
                    throw;
                }
                // Counted on the same counter as SqlException retries, but this path always uses
                // the short random wait, never the exponential one.
                DBRetryCount++;
                if (DBRetryCount == maxRetries)
                {
                    DBRetryCount = 0;
                    RollbackTransaction(transaction, tracer);
                    throw;
                }
                Thread.Sleep(Convert.ToInt32(new Random().NextDouble() * randomSleep));
                Commit(transaction, tracer, randomSleep, maxRetries);
            }
            catch (Exception ex)
            {
                if (tracer != null)
                    tracer.WriteAll(Dortarix.Tools.Trace.Level.Error, "GenericException: " + MethodBase.GetCurrentMethod().Name + ", Exception: " + ex);
                // Any other error rolls back and rethrows at once, without touching the counter.
                RollbackTransaction(transaction, tracer);
                throw;
            }
        }

        public static void RollbackTransaction(SqlTransaction transaction, TraceClientBase tracer)
        {
            try
            {
                // SqlTransaction.Connection is null once the transaction has completed, so in that
                // case rollback is skipped and only a warning is traced.
                if (transaction.Connection != null)
                {
                    transaction.Rollback();
                }
                else
                {
                    if (tracer != null)
                        tracer.WriteAll(Dortarix.Tools.Trace.Level.Warning, "Rollback: " + MethodBase.GetCurrentMethod().Name + "The transaction connection is no longer valid. The transaction has already finished or a network problem has occurred.");
                }
            }
            catch (Exception ex)
            {
                // Rollback failures are logged and swallowed, so the exception that callers such
                // as Commit rethrow is the original one.
                if (tracer != null)
                    tracer.WriteAll(Level.Error, "Rollback: " + MethodBase.GetCurrentMethod().Name + ", Exception: " + ex);
            }
        }
    }
}
