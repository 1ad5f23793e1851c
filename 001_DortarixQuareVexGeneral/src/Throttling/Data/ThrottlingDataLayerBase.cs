/*
 * Base for the throttling data layers: keeps the connection string and an optional trace callback,
 * and runs SQL work through RetryOperationOnError. That method maps constraint and duplicate-key
 * errors to InvalidOperationException, sleeps a random time and retries errors that
 * DBStorage.IsToRetry accepts, and rethrows every other SqlException.
 */
using System;
using System.Collections.Concurrent;
using System.Data.SqlClient;
using System.Threading;
using Dortarix.Tools.Storage;
using Dortarix.Tools.Trace;
using Microsoft.ApplicationBlocks.Data;


namespace Dortarix.QuareVex.General.Throttling.Data
{
    public class ThrottlingDataLayerBase
    {
        /// <summary>
        /// Number of extra attempts after the first, so four calls in total by default.
        /// </summary>
        private const int DefaultRetryCount = 3;

        /// <summary>
        /// Upper bound in milliseconds for the random pause between attempts.
        /// </summary>
        private const int DefaultRetryTimeout = 500;

        #region Variables
        private TraceClientBase.WriteAllDelegate writeAllDelegate;
        #endregion

        #region Initialization

        public ThrottlingDataLayerBase(string connectionString, TraceClientBase.WriteAllDelegate writeAllDelegate)
        {
            ConnectionString = connectionString;
            this.writeAllDelegate = writeAllDelegate;
        }

        #endregion

        #region Properties

        protected string ConnectionString { get; private set; }

        #endregion
        #region Methods

        protected void WriteAll(Level level, params object[] toWrite)
        {
            // Tracing is optional; with a null delegate every WriteAll call does nothing.
            writeAllDelegate?.Invoke(level, toWrite);
        }

        /// <summary>
        /// Maps SQL Server error numbers to InvalidOperationException with the caller's messages:
        /// 547 is a constraint conflict, while 2627 and 2601 are duplicate-key errors. It returns
        /// without throwing for any other error, so the caller can retry it, and when ex is null.
        /// </summary>
        protected static void HandleSqlException(SqlException ex, string messagePKViolation, string messageFKViolation)
        {
            if (ex == null) return;

            if (ex.Errors.Count > 0)
            {
                switch (ex.Errors[0].Number)
                {
                    case 547:
                        // Foreign Key violation
                        throw new InvalidOperationException(messageFKViolation, ex);

                    case 2627:
                    case 2601:
                        // Uniqueness violation
                        throw new InvalidOperationException(messagePKViolation, ex);
                }
            }
        }

        internal static T RetryOperationOnError<T>(Func<T> action)
        {
            return RetryOperationOnError(action, null, null);
        }

        internal static T RetryOperationOnError<T>(Func<T> action, string messagePKViolation, string messageFKViolation)
        {
            return RetryOperationOnError(action, messagePKViolation, messageFKViolation, DefaultRetryCount, DefaultRetryTimeout);
        }

        internal static T RetryOperationOnError<T>(Func<T> action, string messagePKViolation, string messageFKViolation, int numberOfRetries, int retryTimeout)
        {
            // A null action skips the call and returns default(T) at once.
            T result = default(T);
            do
            {
                try
                {
                    if (action != null)
                    {
                        result = action();
                    }
                    return result;
                }
                catch (SqlException e)
                {
                    // Mapped errors throw here, before the retry check, so constraint and
                    // duplicate-key failures are never retried.
                    HandleSqlException(e, messagePKViolation, messageFKViolation);
                    if (DBStorage.IsToRetry(e))
                    {
                        // The pause is random in 0..retryTimeout ms, 0..500 by default, so callers
                        // that fail together do not retry together.
                        Thread.Sleep(Convert.ToInt32(new Random().NextDouble() * retryTimeout));
                    }
                    else
                    {
                        // A bare throw keeps the original stack trace.
                        throw;
                    }
                }
            } while (numberOfRetries-- > 0);

            return result;
        }

        #endregion
    }
}
