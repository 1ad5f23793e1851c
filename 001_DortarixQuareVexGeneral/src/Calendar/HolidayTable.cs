/*
 * Answers whether a date is a holiday by running a row filter over the first table of a
 * DaySetList. The day set is named either by ID or by name.
 */
using System;
using System.Data;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Calendar
{
	public class HolidayTable
    {
        /// <summary>
        /// Placeholders are the day set key, then day, month and year. Rows with a NULL Year match
        /// that day and month in every year.
        /// </summary>
        public const string SELECT_EXPRESSION_TO_HOLIDAY = "DaySetName='{0}' and Day={1} and Month={2} and (Year={3} or Year is NULL)";
        public const string SELECT_EXPRESSION_TO_HOLIDAY_BY_ID = "DaySetID={0} and Day={1} and Month={2} and (Year={3} or Year is NULL)";

        string daySetName;
        string daySetID;

        DaySetList holidayTable = null;

        public HolidayTable( DaySetList daylist, string name , string id )
        {
            daySetName = name;
            daySetID = id;

            holidayTable=daylist;
        }

        /// <summary>
        /// Checks the current local date, with no tracing.
        /// </summary>
        public bool isHoliday()
        {
            return isHoliday( DateTime.Now , null );
        }

        public bool isHoliday( DateTime date, TraceClientBase tracer )
        {
            // With no table the date is never a holiday, whatever the date.
            if( holidayTable==null )
            {
                if( tracer != null )
                    tracer.WriteAll(Level.L7,"HolidayTable is NULL");
                return false;
            }

            // A non-empty ID takes priority over the name.
            bool bID = !string.IsNullOrEmpty(daySetID);

            // The name is wrapped in quotes, so each ' is doubled; A'B becomes 'A''B'. The ID goes
            // in unquoted as given. A null name becomes an empty string.
            string expression = string.Format( bID ? SELECT_EXPRESSION_TO_HOLIDAY_BY_ID : SELECT_EXPRESSION_TO_HOLIDAY, ( bID ? daySetID : ( daySetName ?? string.Empty ).Replace( "'", "''" ) ), date.Day, date.Month, date.Year );

			DataRow[] rows = holidayTable.Tables[0].Select( expression );
			
            if( tracer != null )
                tracer.WriteAll(Level.L7,"Expression:",expression," Count:",rows.Length);
				
			// Any matching row, one or many, counts as a holiday.
			return (rows.Length!=0);
        }
	}
}
