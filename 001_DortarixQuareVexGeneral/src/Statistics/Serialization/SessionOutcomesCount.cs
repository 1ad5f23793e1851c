/*
 * Holds a count per SessionOutcome and prints each outcome with its count, tab-separated, one pair
 * per line.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
  
  [Serializable()]
  public class SessionOutcomesCount {

    private readonly Dictionary<SessionOutcome, int> sessionOutcomesCountList;

    public SessionOutcomesCount(IDictionary<SessionOutcome, int> sessionOutcomesList) {
      // Copies the entries into a new dictionary. A null argument throws ArgumentNullException.
      sessionOutcomesCountList = new Dictionary<SessionOutcome, int>(sessionOutcomesList);
    }

    public SessionOutcomesCount() {
      sessionOutcomesCountList = new Dictionary<SessionOutcome, int>();
    }

    /// <summary>
    /// Exposes the internal dictionary, so edits through it change this object's counts.
    /// </summary>
    public Dictionary<SessionOutcome, int> SessionOutcomesCountList {
      get { return sessionOutcomesCountList; }
    }

    /// <summary>
    /// Reads through the property, which returns the same dictionary as the field. With no entries
    /// the result is an empty string.
    /// </summary>
    public override string ToString() {
      StringBuilder sessionOutcomes = new StringBuilder();

      foreach (KeyValuePair<SessionOutcome, int> kv in SessionOutcomesCountList) {
        sessionOutcomes.Append(kv.Key).Append("\t").Append(kv.Value).Append(Environment.NewLine);
      }

      return sessionOutcomes.ToString();
    }

  }
}
