/*
 * Holds a count per OutcomeReasons value and prints each reason with its count, one pair per line.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    [Serializable()]
    public class MediaOutcomesCount
    {

        private readonly Dictionary<OutcomeReasons, int> mediaOutcomesCountList;

        public MediaOutcomesCount()
        {
            // Starts empty. Counts are added through the MediaOutcomesCountLst property, which
            // exposes this same instance.
            mediaOutcomesCountList = new Dictionary<OutcomeReasons, int>();
        }

        public MediaOutcomesCount(IDictionary<OutcomeReasons, int> mediaOutcomesCountList)
        {
            // The new dictionary is a copy of the caller's entries. A null argument throws
            // ArgumentNullException from the Dictionary constructor.
            this.mediaOutcomesCountList = new Dictionary<OutcomeReasons, int>(mediaOutcomesCountList);
        }

        public Dictionary<OutcomeReasons, int> MediaOutcomesCountLst
        {
            // Returns the internal dictionary itself, not a copy.
            get { return mediaOutcomesCountList; }
        }

        /// <summary>
        /// Appends each enum key's text, a space and its count, then a newline. With no entries the
        /// result is an empty string.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sessionOutcomes = new StringBuilder();

            foreach (KeyValuePair<OutcomeReasons, int> kv in mediaOutcomesCountList)
            {
                sessionOutcomes.Append(kv.Key).Append(" ").Append(kv.Value).Append(Environment.NewLine);
            }

            return sessionOutcomes.ToString();
        }

    }
}
