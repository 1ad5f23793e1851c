using System;
using System.Data;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Calendar
{
    /// <summary>
    /// The days of the day sets (holidays): one row a day, for one year or, with Year NULL, for
    /// every year.
    /// </summary>
    [Serializable]
    public class DaySetList : DataSet
    {
        public DaySetList()
        {
            DataSetName = "DaySetList";
            DataTable table = Tables.Add("DaySet");
            table.Columns.Add("DaySetName", typeof(string));
            table.Columns.Add("DaySetID", typeof(int));
            table.Columns.Add("Day", typeof(int));
            table.Columns.Add("Month", typeof(int));
            table.Columns.Add("Year", typeof(int));
        }

        protected DaySetList(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
