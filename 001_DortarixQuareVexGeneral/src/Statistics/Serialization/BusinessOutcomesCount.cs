/*
 * Holds a count per integer business-outcome key and prints each key with its count, one pair per
 * line.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Dortarix.QuareVex.General.Statistics.Serialization {

  [Serializable()]
  public class BusinessOutcomesCount {

    private readonly Dictionary<int, int> businessOutcomesCountList;

    /// <summary>
    /// Copies the entries into a new dictionary, so later changes to the caller's dictionary are
    /// not seen here. A null argument makes the Dictionary constructor throw ArgumentNullException.
    /// </summary>
    public BusinessOutcomesCount(IDictionary<int, int> businessOutcomesList) {
      businessOutcomesCountList = new Dictionary<int, int>(businessOutcomesList);
    }

    public BusinessOutcomesCount() {
      businessOutcomesCountList = new Dictionary<int, int>();
    }

    /// <summary>
    /// Returns the live dictionary, so callers can add or change counts in place.
    /// </summary>
    public Dictionary<int, int> BusinessOutcomesCountList {
      get { return businessOutcomesCountList; }
    }

    /// <summary>
    /// Writes "key count" per line. For example, {3: 5, 8: 2} gives "3 5" and "8 2" in enumeration
    /// order. An empty map gives an empty string.
    /// </summary>
    public override string ToString() {
      StringBuilder bocl = new StringBuilder();

      foreach (KeyValuePair<int, int> kv in businessOutcomesCountList) {
        bocl.Append(kv.Key).Append(" ").Append(kv.Value).Append(Environment.NewLine);
      }

      return bocl.ToString();
    }

  }
}
