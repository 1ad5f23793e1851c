/*
 * Plain serializable data holder for one weekly window: a DayOfWeek plus Start and End TimeSpan
 * values, all set through properties.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class AddressTypeRuleSchedule : IAddressTypeRuleSchedule
    {
        #region Class variables

        public DayOfWeek DayOfWeek { get; set; }
        public TimeSpan Start { get; set; }
        public TimeSpan End { get; set; }

        #endregion

        #region Constructors

        public AddressTypeRuleSchedule() { }

        #endregion
    }
}
