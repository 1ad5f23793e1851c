// Stand-in for Microsoft.ApplicationBlocks.Data (no registry serves it): the members that
// QuareVex.General calls, running stored procedures through SqlClient with parameter discovery.
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace Microsoft.ApplicationBlocks.Data
{
    public static class SqlHelper
    {
        /// <summary>
        /// Runs a stored procedure; the values fill its parameters in declaration order. Returns
        /// the number of rows affected.
        /// </summary>
        public static int ExecuteNonQuery(string connectionString, string spName, params object[] parameterValues)
        {
            using (var connection = new SqlConnection(connectionString))
            {
                connection.Open();
                return Prepare(connection, spName, parameterValues).ExecuteNonQuery();
            }
        }

        public static object ExecuteScalar(string connectionString, string spName, params object[] parameterValues)
        {
            using (var connection = new SqlConnection(connectionString))
            {
                connection.Open();
                return Prepare(connection, spName, parameterValues).ExecuteScalar();
            }
        }

        /// <summary>
        /// The reader owns its connection: disposing it closes both.
        /// </summary>
        public static QuareVexSqlDataReader ExecuteReader(string connectionString, string spName, params object[] parameterValues)
        {
            var connection = new SqlConnection(connectionString);
            try
            {
                connection.Open();
                // Returns a wrapper that exposes only Read, five getters and Dispose, whereas the
                // library's SqlHelper.ExecuteReader returns a SqlDataReader.
                return new QuareVexSqlDataReader(Prepare(connection, spName, parameterValues).ExecuteReader(CommandBehavior.CloseConnection));
            }
            catch
            {
                connection.Dispose();
                throw;
            }
        }

        private static SqlCommand Prepare(SqlConnection connection, string spName, object[] parameterValues)
        {
            var command = new SqlCommand(spName, connection) { CommandType = CommandType.StoredProcedure };
            if (parameterValues != null && parameterValues.Length > 0)
            {
                // Discovers the procedure's parameters on every call, with a round trip to the
                // server; the library's SqlHelper caches the discovered set per connection string
                // and procedure name.
                SqlCommandBuilder.DeriveParameters(command);
                SqlParameter[] inputs = command.Parameters.Cast<SqlParameter>().Where(p => p.Direction != ParameterDirection.ReturnValue).ToArray();
                if (inputs.Length != parameterValues.Length)
                {
                    throw new ArgumentException("Parameter count does not match Parameter Value count.");
                }
                for (int i = 0; i < inputs.Length; i++)
                {
                    inputs[i].Value = parameterValues[i] ?? DBNull.Value;
                }
            }
            return command;
        }
    }

    /// <summary>
    /// A SqlDataReader that closes its connection when disposed.
    /// </summary>
    public sealed class QuareVexSqlDataReader : IDisposable
    {
        private readonly SqlDataReader reader;

        internal QuareVexSqlDataReader(SqlDataReader reader)
        {
            this.reader = reader;
        }

        public bool Read() { return reader.Read(); }
        public string GetString(int i) { return reader.GetString(i); }
        public int GetInt32(int i) { return reader.GetInt32(i); }
        public short GetInt16(int i) { return reader.GetInt16(i); }
        public bool GetBoolean(int i) { return reader.GetBoolean(i); }

        public void Dispose()
        {
            reader.Dispose();
        }
    }
}
