/*
 * Holds the retry settings of one address type rule, and turns a map of address types to time
 * zones into a SQL table parameter. For each of eleven call outcomes, from Busy to VoiceMail, it
 * keeps a short MaxTries, an int RetryAfter, a short AdjustPriority and a bool TriesCountForTotal,
 * plus a date range, weekly schedules and excluded days. ToString lays all of these out as a
 * column-aligned text block. The two static methods do not touch any instance: CreateDataModel
 * builds a parent/child data set from the map, and GetAddressTypeParameter sends only its child
 * TimeZone table to SQL Server as a structured parameter.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// With Serializable, serialization covers every field, so the items in the schedule list must
    /// be serializable too; AddressTypeRuleSchedule is marked the same way.
    /// </summary>
    [Serializable]
    public class AddressTypeRule : IAddressTypeRule
    {
        #region Class variables

        public string AddressType { get; set; }
        public int AddressTypeID { get; set; }
        public short AddressTypePriority { get; set; }
        public int AddressTypeRuleID { get; set; }
        /// <summary>
        /// The four setting groups below cover the same eleven outcomes, with AdjustPriority and
        /// MaxTries as short and RetryAfter as int; an outcome added to one group belongs in all
        /// four and in ToString.
        /// </summary>
        public short AdjustPriorityOnBusy { get; set; }
        public short AdjustPriorityOnCancelled { get; set; }
        public short AdjustPriorityOnInvalidNumber { get; set; }
        public short AdjustPriorityOnOperationError { get; set; }
        public short AdjustPriorityOnTopPriority { get; set; }
        public short AdjustPriorityOnNoAnswer { get; set; }
        public short AdjustPriorityOnNotReachable { get; set; }
        public short AdjustPriorityOnNuisance { get; set; }
        public short AdjustPriorityOnOther { get; set; }
        public short AdjustPriorityOnRejected { get; set; }
        public short AdjustPriorityOnVoiceMail { get; set; }
        public short MaxTriesBusy { get; set; }
        public short MaxTriesCancelled { get; set; }
        public short MaxTriesTopPriority { get; set; }
        public short MaxTriesInvalidNumber { get; set; }
        public short MaxTriesOperationError { get; set; }
        public short MaxTriesNoAnswer { get; set; }
        public short MaxTriesNotReachable { get; set; }
        public short MaxTriesNuisance { get; set; }
        public short MaxTriesOther { get; set; }
        public short MaxTriesRejected { get; set; }
        public short MaxTriesVoiceMail { get; set; }
        public InteractionMediaType MediaType { get; set; }
        public int RetryAfterBusy { get; set; }
        public int RetryAfterCancelled { get; set; }
        public int RetryAfterInvalidNumber { get; set; }
        public int RetryAfterOperationError { get; set; }
        public int RetryAfterTopPriority { get; set; }
        public int RetryAfterNoAnswer { get; set; }
        public int RetryAfterNotReachable { get; set; }
        public int RetryAfterNuisance { get; set; }
        public int RetryAfterOther { get; set; }
        public int RetryAfterRejected { get; set; }
        public int RetryAfterVoiceMail { get; set; }
        public bool TriesCountForTotalBusy { get; set; }
        public bool TriesCountForTotalNoAnswer { get; set; }
        public bool TriesCountForTotalRejected { get; set; }
        public bool TriesCountForTotalInvalidNumber { get; set; }
        public bool TriesCountForTotalOther { get; set; }
        public bool TriesCountForTotalNuisance { get; set; }
        public bool TriesCountForTotalCancelled { get; set; }
        public bool TriesCountForTotalVoiceMail { get; set; }
        public bool TriesCountForTotalNotReachable { get; set; }
        public bool TriesCountForTotalTopPriority { get; set; }
        public bool TriesCountForTotalOperationError { get; set; }
        /// <summary>
        /// ToString prints only the date part of StartDate and EndDate as dd/MM/yyyy, so any time
        /// of day is dropped from the text.
        /// </summary>
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public List<IAddressTypeRuleSchedule> AddressTypeRuleSchedules { get; set; }
        /// <summary>
        /// DaysOut compares full DateTime values, so one day entered with two different times
        /// counts as two entries, while exact duplicates are stored once.
        /// </summary>
        public HashSet<DateTime> DaysOut { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Both collections start empty rather than null because ToString reads their Count and
        /// enumerates them; setting either property to null later makes ToString throw
        /// NullReferenceException.
        /// </summary>
        public AddressTypeRule()
        {
            AddressTypeRuleSchedules = new List<IAddressTypeRuleSchedule>();
            DaysOut = new HashSet<DateTime>();
        }

        #endregion

        /// <summary>
        /// Writes one line per setting, each label padded to 34 characters so values line up; the
        /// two collections follow, with the first item on the label line and later items indented
        /// by 34 spaces.
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();

            sb.Append("AddressTypeRuleID:                ").Append(AddressTypeRuleID).Append(Environment.NewLine);
            sb.Append("AddressTypeID:                    ").Append(AddressTypeID).Append(Environment.NewLine);
            sb.Append("AddressType:                      ").Append(AddressType).Append(Environment.NewLine);
            sb.Append("AddressTypePriority:              ").Append(AddressTypePriority).Append(Environment.NewLine);
            sb.Append("MediaType:                        ").Append(MediaType).Append(Environment.NewLine);
            sb.Append("MaxTriesTopPriority:              ").Append(MaxTriesTopPriority).Append(Environment.NewLine);
            sb.Append("MaxTriesOperationError:           ").Append(MaxTriesOperationError).Append(Environment.NewLine);
            sb.Append("MaxTriesBusy:                     ").Append(MaxTriesBusy).Append(Environment.NewLine);
            sb.Append("MaxTriesNoAnswer:                 ").Append(MaxTriesNoAnswer).Append(Environment.NewLine);
            sb.Append("MaxTriesRejected:                 ").Append(MaxTriesRejected).Append(Environment.NewLine);
            sb.Append("MaxTriesInvalidNumber:            ").Append(MaxTriesInvalidNumber).Append(Environment.NewLine);
            sb.Append("MaxTriesOther:                    ").Append(MaxTriesOther).Append(Environment.NewLine);
            sb.Append("MaxTriesNuisance:                 ").Append(MaxTriesNuisance).Append(Environment.NewLine);
            sb.Append("MaxTriesCancelled:                ").Append(MaxTriesCancelled).Append(Environment.NewLine);
            sb.Append("MaxTriesVoiceMail:                ").Append(MaxTriesVoiceMail).Append(Environment.NewLine);
            sb.Append("MaxTriesNotReachable:             ").Append(MaxTriesNotReachable).Append(Environment.NewLine);
            sb.Append("RetryAfterTopPriority:            ").Append(RetryAfterTopPriority).Append(Environment.NewLine);
            sb.Append("RetryAfterOperationError:         ").Append(RetryAfterOperationError).Append(Environment.NewLine);
            sb.Append("RetryAfterBusy:                   ").Append(RetryAfterBusy).Append(Environment.NewLine);
            sb.Append("RetryAfterNoAnswer:               ").Append(RetryAfterNoAnswer).Append(Environment.NewLine);
            sb.Append("RetryAfterRejected:               ").Append(RetryAfterRejected).Append(Environment.NewLine);
            sb.Append("RetryAfterInvalidNumber:          ").Append(RetryAfterInvalidNumber).Append(Environment.NewLine);
            sb.Append("RetryAfterOther:                  ").Append(RetryAfterOther).Append(Environment.NewLine);
            sb.Append("RetryAfterNuisance:               ").Append(RetryAfterNuisance).Append(Environment.NewLine);
            sb.Append("RetryAfterCancelled:              ").Append(RetryAfterCancelled).Append(Environment.NewLine);
            sb.Append("RetryAfterVoiceMail:              ").Append(RetryAfterVoiceMail).Append(Environment.NewLine);
            sb.Append("RetryAfterNotReachable:           ").Append(RetryAfterNotReachable).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnTopPriority:      ").Append(AdjustPriorityOnTopPriority).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnOperationError:   ").Append(AdjustPriorityOnOperationError).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnBusy:             ").Append(AdjustPriorityOnBusy).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnNoAnswer:         ").Append(AdjustPriorityOnNoAnswer).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnRejected:         ").Append(AdjustPriorityOnRejected).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnInvalidNumber:    ").Append(AdjustPriorityOnInvalidNumber).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnOther:            ").Append(AdjustPriorityOnOther).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnNuisance:         ").Append(AdjustPriorityOnNuisance).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnCancelled:        ").Append(AdjustPriorityOnCancelled).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnVoiceMail:        ").Append(AdjustPriorityOnVoiceMail).Append(Environment.NewLine);
            sb.Append("AdjustPriorityOnNotReachable:     ").Append(AdjustPriorityOnNotReachable).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalTopPriority:    ").Append(TriesCountForTotalTopPriority).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalOperationError: ").Append(TriesCountForTotalOperationError).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalBusy:           ").Append(TriesCountForTotalBusy).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalNoAnswer:       ").Append(TriesCountForTotalNoAnswer).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalRejected:       ").Append(TriesCountForTotalRejected).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalInvalidNumber:  ").Append(TriesCountForTotalInvalidNumber).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalOther:          ").Append(TriesCountForTotalOther).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalNuisance:       ").Append(TriesCountForTotalNuisance).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalCancelled:      ").Append(TriesCountForTotalCancelled).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalVoiceMail:      ").Append(TriesCountForTotalVoiceMail).Append(Environment.NewLine);
            sb.Append("TriesCountForTotalNotReachable:   ").Append(TriesCountForTotalNotReachable).Append(Environment.NewLine);
            sb.Append("StartDate:                        ").Append(StartDate.ToString("dd/MM/yyyy")).Append(Environment.NewLine);
            sb.Append("EndDate:                          ").Append(EndDate.ToString("dd/MM/yyyy")).Append(Environment.NewLine);

            sb.Append("AddressTypeRuleSchedules:         ");

            var first = true;
            // The loop variable has the concrete type AddressTypeRuleSchedule, so foreach casts
            // each interface item and throws InvalidCastException for any other
            // IAddressTypeRuleSchedule implementation.
            foreach (AddressTypeRuleSchedule s in AddressTypeRuleSchedules)
            {
                if (first)
                    first = false;
                else
                    sb.Append("                                  "); // Indent the second onwards

                // Example: Monday from 09:00 to 17:30 prints as Monday [09:00:00 -> 17:30:00] in
                // TimeSpan's default format, with a trailing space before the newline.
                sb.Append(s.DayOfWeek)
                  .Append(" [").Append(s.Start)
                  .Append(" -> ").Append(s.End)
                  .Append("] ").Append(Environment.NewLine);
            }
            // An empty list still ends the label line with -- so the next label starts on a fresh
            // line.
            if (AddressTypeRuleSchedules.Count == 0)
                sb.Append("--").Append(Environment.NewLine);

            sb.Append("AddressTypeRuleDaysOut:           ");

            first = true;
            // HashSet enumeration order is unspecified, so days out are not printed sorted by
            // date.
            foreach (var d in DaysOut)
            {
                if (first)
                    first = false;
                else
                    sb.Append("                                  "); // Indent the second onwards

                sb.Append(d.ToString("dd/MM/yyyy"))
                  .Append(Environment.NewLine);
            }
            // The same -- placeholder as for schedules, so the returned text always ends with a
            // newline.
            if (DaysOut.Count == 0)
                sb.Append("--").Append(Environment.NewLine);

            return sb.ToString();
        }

        #region Conversion functions

        /// <summary>
        /// Builds a data set with one AddressTypeRule row per dictionary key and, under it, one
        /// TimeZone row per zone. Example: {7: [zone A, zone B], 9: []} gives parent rows for 7 and
        /// 9 and two TimeZone rows under 7, each given -1 and the zone's Id string, while 9 gets no
        /// child rows. A null map gives an empty data set, and a null zone list under a key throws
        /// NullReferenceException in the inner foreach.
        /// </summary>
        public static AddressTypeRuleTimeZones CreateDataModel(Dictionary<int, IEnumerable<TimeZoneInfo>> addressTypes)
        {
            var ret = new AddressTypeRuleTimeZones();
            if (addressTypes == null)
                return new AddressTypeRuleTimeZones();

            foreach (var atId in addressTypes.Keys)
            {
                IEnumerable<TimeZoneInfo> timeZones;
                // The key comes from Keys, so TryGetValue always finds it here and serves only to
                // fetch the value.
                if (addressTypes.TryGetValue(atId, out timeZones))
                {
                    // The new parent row is passed to every AddTimeZoneRow call for this key,
                    // which ties those zones to this address type.
                    var atRow = ret.AddressTypeRule.AddAddressTypeRuleRow(atId);
                    foreach (var tz in timeZones)
                    {
                        ret.TimeZone.AddTimeZoneRow(atRow, -1, tz.Id);
                    }
                }
            }

            return ret;
        }

        public static SqlParameter GetAddressTypeParameter(Dictionary<int, IEnumerable<TimeZoneInfo>> addressTypes)
        {
            var dt = CreateDataModel(addressTypes).TimeZone;
            return new SqlParameter("@AddressTypes", SqlDbType.Structured)
                   {
                       Value = dt,
                       TypeName = "AddressType_v_3_6_0"
                   };
        }
        #endregion
    }
}
