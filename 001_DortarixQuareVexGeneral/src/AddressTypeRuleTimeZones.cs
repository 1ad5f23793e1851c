/*
 * Holds address types and their time zones as a typed DataSet of two tables linked by
 * AddressTypeID. AddressTypeRule has one row per address type, keyed by that ID. TimeZone holds
 * child rows of ID, order and zone ID. The constructor adds both tables to the set before relating
 * them, because a relation needs both tables in the same set. AddTimeZoneRow copies the ID from a
 * given parent row, so parent rows are added first.
 */
using System;
using System.Data;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Address types and, under each, the time zones in which it may be called. The TimeZone
    /// table is what the database receives as a table parameter.
    /// </summary>
    [Serializable]
    public class AddressTypeRuleTimeZones : DataSet
    {
        public AddressTypeRuleTimeZones()
        {
            DataSetName = "AddressTypeRuleTimeZones";
            AddressTypeRule = new AddressTypeRuleDataTable();
            TimeZone = new TimeZoneDataTable();
            Tables.Add(AddressTypeRule);
            Tables.Add(TimeZone);
            // Adding the relation by columns also creates a foreign-key constraint. A TimeZone row
            // whose non-null AddressTypeID has no AddressTypeRule row is therefore refused.
            Relations.Add("AddressTypeRule_TimeZone", AddressTypeRule.AddressTypeIDColumn, TimeZone.AddressTypeIDColumn);
        }

        protected AddressTypeRuleTimeZones(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public AddressTypeRuleDataTable AddressTypeRule { get; private set; }

        public TimeZoneDataTable TimeZone { get; private set; }

        [Serializable]
        public class AddressTypeRuleDataTable : DataTable
        {
            public AddressTypeRuleDataTable()
                : base("AddressTypeRule")
            {
                AddressTypeIDColumn = Columns.Add("AddressTypeID", typeof(int));
                // The key makes AddressTypeID unique, so adding the same ID twice throws.
                PrimaryKey = new[] { AddressTypeIDColumn };
            }

            protected AddressTypeRuleDataTable(SerializationInfo info, StreamingContext context)
                : base(info, context)
            {
            }

            public DataColumn AddressTypeIDColumn { get; private set; }

            public DataRow AddAddressTypeRuleRow(int addressTypeID)
            {
                return Rows.Add(addressTypeID);
            }
        }

        [Serializable]
        public class TimeZoneDataTable : DataTable
        {
            public TimeZoneDataTable()
                : base("TimeZone")
            {
                AddressTypeIDColumn = Columns.Add("AddressTypeID", typeof(int));
                // Nothing keys TimeZoneOrder, so two zones under one address type may share an
                // order.
                Columns.Add("TimeZoneOrder", typeof(int));
                Columns.Add("TimeZoneID", typeof(string));
            }

            protected TimeZoneDataTable(SerializationInfo info, StreamingContext context)
                : base(info, context)
            {
            }

            public DataColumn AddressTypeIDColumn { get; private set; }

            /// <summary>
            /// A time zone under the address type of parentRow.
            /// </summary>
            public DataRow AddTimeZoneRow(DataRow parentRow, int timeZoneOrder, string timeZoneID)
            {
                // parentRow[0] is AddressTypeID, the first and only column of AddressTypeRule. A
                // parent with ID 7, order 2 and a zone ID give the row (7, 2, zone ID).
                return Rows.Add(parentRow[0], timeZoneOrder, timeZoneID);
            }
        }
    }
}
