/*
 * Pairs a ResultAgentStateTime with a list of service IDs. Its ToString appends the IDs after the
 * state-time text.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class ResultAgentStateTimeServicesList : IResultAgentStateTimeServicesList {

    public ResultAgentStateTimeServicesList() {
      // The default state carries StateOrReason -1, and the list starts empty.
      StateTime = new ResultAgentStateTime();
      ServicesList = new List<int>();
    }

    public ResultAgentStateTimeServicesList(ResultAgentStateTime stateTime, IEnumerable<int> servicesList) {
      this.StateTime = stateTime;
      // The IDs are copied into a new list. A null sequence makes the List constructor throw
      // ArgumentNullException.
      this.ServicesList = new List<int>(servicesList);
    }

    [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set is used by Statistics to create result object.")]
    public List<int> ServicesList { get; set; }

    public ResultAgentStateTime StateTime { get; set; }

    /// <summary>
    /// StateTime must not be null here. With the state text above and services [4, 7], the result
    /// ends in " [ 4 7 ] ", and an empty list gives " [ ] ".
    /// </summary>
    public string ToString()
    {
      string str = "" + StateTime.ToString() + " [ ";

      foreach (int sId in ServicesList)
        str += sId + " ";

      str += "] ";

      return str;
    }

  }
}
