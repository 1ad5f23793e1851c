// Stand-in for LumenWorks.Framework.IO.Csv.CsvReader (not served by any registry): the members that
// the plug-ins call, reading through the Sylvan.Data.Csv package.
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using Sylvan.Data.Csv;

namespace LumenWorks.Framework.IO.Csv
{
    public enum MissingFieldAction
    {
        ParseError,
        ReplaceByEmpty,
        ReplaceByNull
    }

    /// <summary>
    /// Reads delimited text as an IDataReader, for SqlBulkCopy.
    /// </summary>
    public class CsvReader : IDataReader
    {
        private readonly CsvDataReader reader;

        public CsvReader(TextReader textReader, bool hasHeaders, char delimiter)
        {
            reader = CsvDataReader.Create(textReader, new CsvDataReaderOptions { HasHeaders = hasHeaders, Delimiter = delimiter });
        }

        public MissingFieldAction MissingFieldAction { get; set; }

        private bool IsMissing(int i)
        {
            return i >= reader.RowFieldCount;
        }

        public object GetValue(int i)
        {
            if (IsMissing(i))
            {
                switch (MissingFieldAction)
                {
                    case MissingFieldAction.ReplaceByNull: return DBNull.Value;
                    case MissingFieldAction.ReplaceByEmpty: return string.Empty;
                    // Under ParseError, LumenWorks throws its own MissingFieldCsvException for a
                    // missing field; this stub throws InvalidDataException instead, so code that
                    // catches the library's CSV exception types will not catch this one.
                    default: throw new InvalidDataException("Field " + i + " is missing on this record.");
                }
            }
            return reader.GetString(i);
        }

        public bool IsDBNull(int i) { return GetValue(i) == DBNull.Value; }
        public string GetString(int i) { return GetValue(i) as string; }
        public object this[int i] { get { return GetValue(i); } }
        public object this[string name] { get { return GetValue(GetOrdinal(name)); } }
        public int GetValues(object[] values)
        {
            int count = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < count; i++) values[i] = GetValue(i);
            return count;
        }

        public int FieldCount { get { return reader.FieldCount; } }
        public bool Read() { return reader.Read(); }
        public bool NextResult() { return false; }
        public string GetName(int i) { return reader.GetName(i); }
        public int GetOrdinal(string name) { return reader.GetOrdinal(name); }
        public Type GetFieldType(int i) { return typeof(string); }
        public string GetDataTypeName(int i) { return "string"; }
        public DataTable GetSchemaTable() { return reader.GetSchemaTable(); }
        public int Depth { get { return 0; } }
        public bool IsClosed { get { return reader.IsClosed; } }
        public int RecordsAffected { get { return -1; } }
        public void Close() { reader.Close(); }
        public void Dispose() { reader.Dispose(); }

        public bool GetBoolean(int i) { return Convert.ToBoolean(GetValue(i)); }
        public byte GetByte(int i) { return Convert.ToByte(GetValue(i)); }
        public long GetBytes(int i, long fieldOffset, byte[] buffer, int bufferoffset, int length) { throw new NotSupportedException(); }
        public char GetChar(int i) { return Convert.ToChar(GetValue(i)); }
        public long GetChars(int i, long fieldoffset, char[] buffer, int bufferoffset, int length) { throw new NotSupportedException(); }
        public IDataReader GetData(int i) { throw new NotSupportedException(); }
        public DateTime GetDateTime(int i) { return Convert.ToDateTime(GetValue(i)); }
        public decimal GetDecimal(int i) { return Convert.ToDecimal(GetValue(i)); }
        public double GetDouble(int i) { return Convert.ToDouble(GetValue(i)); }
        public float GetFloat(int i) { return Convert.ToSingle(GetValue(i)); }
        public Guid GetGuid(int i) { return Guid.Parse(GetString(i)); }
        public short GetInt16(int i) { return Convert.ToInt16(GetValue(i)); }
        public int GetInt32(int i) { return Convert.ToInt32(GetValue(i)); }
        public long GetInt64(int i) { return Convert.ToInt64(GetValue(i)); }
    }
}
