/*
 * Reads typed column values from the current row of a data reader, returning a caller-supplied
 * default when the requested column does not exist or holds DBNull. The nullable variants return
 * null in those cases instead. Each method applies the same two checks before calling the reader's
 * own typed getter, so the caller must already have positioned the reader on a row. GetTimeSpan is
 * the only method that targets SqlDataReader.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace Dortarix.Tools.ExtensionMethods
{
    /// <summary>
    /// Class containing extension methods related to the IDataReader interface
    /// </summary>
    public static class DataReader
    {
        /// <summary>
        /// Example: on a three-column row, ordinal 5 fails the FieldCount test and defaultValue is
        /// returned without touching the reader. Ordinal 1 holding DBNull also returns
        /// defaultValue.
        /// </summary>
        public static byte GetByte(this IDataReader reader, int ordinal, byte defaultValue)
        {
            byte result = defaultValue;

            // Comparing against FieldCount makes an ordinal past the last column yield the default
            // instead of an exception from the reader.
            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    // In C#, instance methods take precedence over extension methods, so this
                    // calls IDataReader.GetByte and does not recurse into this method. The same
                    // resolution applies to every getter below.
                    result = reader.GetByte(ordinal);
                }
            }

            return result;
        }

        public static Int16 GetInt16(this IDataReader reader, int ordinal, Int16 defaultValue)
        {
            Int16 result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetInt16(ordinal);
                }
            }

            return result;
        }

        public static Int32 GetInt32(this IDataReader reader, int ordinal, Int32 defaultValue)
        {
            Int32 result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetInt32(ordinal);
                }
            }

            return result;
        }

        /// <summary>
        /// A missing column and a DBNull value both come back as null, so callers cannot tell them
        /// apart.
        /// </summary>
        public static Int32? GetNullableInt32(this IDataReader reader, int ordinal)
        {
            Int32? result = null;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetInt32(ordinal);
                }
            }

            return result;
        }

        public static Double GetDouble(this IDataReader reader, int ordinal, Double defaultValue)
        {
            Double result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetDouble(ordinal);
                }
            }

            return result;
        }

        public static Single GetFloat(this IDataReader reader, int ordinal, Single defaultValue)
        {
            Single result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetFloat(ordinal);
                }
            }

            return result;
        }

        public static String GetString(this IDataReader reader, int ordinal, String defaultValue)
        {
            string result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    // defaultValue may itself be null, in which case a missing or DBNull column
                    // yields null.
                    result = reader.GetString(ordinal);
                }
            }

            return result;
        }

        public static Boolean GetBoolean(this IDataReader reader, int ordinal, Boolean defaultValue)
        {
            Boolean result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetBoolean(ordinal);
                }
            }

            return result;
        }

        public static Boolean? GetNullableBoolean(this IDataReader reader, int ordinal)
        {
            Boolean? result = null;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetBoolean(ordinal);
                }
            }

            return result;
        }

        public static DateTime GetDateTime(this IDataReader reader, int ordinal, DateTime defaultValue)
        {
            DateTime result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetDateTime(ordinal);
                }
            }

            return result;
        }

        public static DateTime? GetNullableDateTime(this IDataReader reader, int ordinal)
        {
            DateTime? result = null;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetDateTime(ordinal);
                }
            }

            return result;
        }

        /// <summary>
        /// Extends SqlDataReader rather than IDataReader because the interface has no TimeSpan
        /// getter; SqlDataReader.GetTimeSpan supplies it.
        /// </summary>
        public static TimeSpan GetTimeSpan(this SqlDataReader reader, int ordinal, TimeSpan defaultValue)
        {
            TimeSpan result = defaultValue;

            if (reader.FieldCount > ordinal)
            {
                if (!reader.IsDBNull(ordinal))
                {
                    result = reader.GetTimeSpan(ordinal);
                }
            }

            return result;
        }
    }
}
